Imports Newtonsoft.Json
''' <summary>
''' Describes a kind of metadata node: its identity, its name, and whether and how its instances
''' hold values. The parameterless constructor leaves InstanceID as Guid.Empty and Name and
''' Specifier as Nothing.
''' </summary>
Public Class MetaStoreNodeType
    Inherits CrossAppDomainObject

    Public Sub New()

    End Sub

    Public Sub New(instanceID As Guid, name As String, Optional valueSerialization As HasValues = HasValues.NoValues, Optional isLocalizable As Boolean = False, Optional specifier As String = "", Optional editMode As ValueEditMode = ValueEditMode.NotEditable)


        Me.InstanceID = instanceID
        Me.Name = name
        Me.ValueSerialization = valueSerialization
        Me.Specifier = specifier
        Me.IsLocalizable = isLocalizable
        Me.EditMode = editMode


    End Sub

    ''' <summary>
    ''' Same as the Guid overload, but the ID is parsed from text. Guid.Parse throws on a
    ''' malformed string or Nothing, so an invalid ID fails at construction.
    ''' </summary>
    Public Sub New(instanceID As String, name As String, Optional valueSerialization As HasValues = HasValues.NoValues, Optional isLocalizable As Boolean = False, Optional specifier As String = "", Optional editMode As ValueEditMode = ValueEditMode.NotEditable)

        Me.InstanceID = Guid.Parse(instanceID)
        Me.Name = name
        Me.ValueSerialization = valueSerialization
        Me.Specifier = specifier
        Me.IsLocalizable = isLocalizable
        Me.EditMode = editMode

    End Sub

    Public Overridable Property InstanceID As Guid

    Public Overridable Property Name As String

    Public Overridable Property Specifier As String

    ''' <summary>
    ''' Gets whether this kind of node in theory contains values and if so, if it is a single valued or collection valued node.
    ''' Derived classes may only return values different from NoValues if the value kind of the node instances is stored in 
    ''' the "Value" property
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Property ValueSerialization As HasValues = HasValues.NoValues

    ''' <summary>
    ''' Value indicating whether this kind of node in theory contains values and if so, if the values are localizable on the value level
    ''' (i.e.: the same value can be localized in N languages, based on a Key. Multi-value node may localize each value
    ''' individually or they have to be grouped into a single string representation, and wholy localized as a collection)
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Property IsLocalizable As Boolean = False

    ''' <summary>
    ''' The optional parameter defaults match these initializers, except Specifier, which both
    ''' constructors set to an empty string rather than Nothing.
    ''' </summary>
    Public Overridable Property EditMode As ValueEditMode = ValueEditMode.NotEditable



End Class
