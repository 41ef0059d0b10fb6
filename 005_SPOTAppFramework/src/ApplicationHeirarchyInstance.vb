' Holds one stored node instance as a flat record: its own ID, owning application, parent
' instance, optional node ID and ordinal, level, tag, and a value kept as text, bytes or both,
' plus a deletion flag. Every persisted property carries matching JsonProperty and DataMember
' names of one or two letters, so payloads stay short and those letters, not the property names,
' form the wire contract. Properties marked JsonIgnore and IgnoreDataMember exist only on the
' in-memory object and come back as Nothing or False after a round trip.
' MetaStoreNodeInstanceResult groups a list of instances with a list of IDs to delete.
Imports System.Collections.Concurrent
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

''' <summary>
''' Adds only plain stored properties with no validation, so any value is accepted, including
''' Nothing for strings and arrays.
''' </summary>
Public Class MetaStoreNodeInstance
    Inherits CrossAppDomainObject

    Public Sub New()
        MyBase.New()
    End Sub

    Private _InstanceID As Guid
    ''' <summary>
    ''' Changing any of these key strings stops data written under the old key from loading into the
    ''' property.
    ''' </summary>
    <JsonProperty("I")>
    <DataMember(Name:="I")>
    Public Property InstanceID As Guid
        Get
            Return _InstanceID
        End Get
        Set(value As Guid)
            _InstanceID = value
        End Set
    End Property

    Private _SPApplicationID As Guid
    <JsonProperty("A")>
    <DataMember(Name:="A")>
    Public Property SPApplicationID As Guid
        Get
            Return _SPApplicationID
        End Get
        Set(value As Guid)
            _SPApplicationID = value
        End Set
    End Property


    Private _InstanceType As String
    <JsonProperty("N")>
    <DataMember(Name:="N")>
    Public Property InstanceType As String
        Get
            Return _InstanceType
        End Get
        Set(value As String)
            _InstanceType = value
        End Set
    End Property


    ''' <summary>
    ''' A plain Guid rather than Nullable, so it always carries a value, unlike
    ''' SPApplicationMetaStoreNodeID below, which can be Nothing.
    ''' </summary>
    Private _ParentSPApplicationMetaStoreNodeInstanceID As Guid
    <JsonProperty("P")>
    <DataMember(Name:="P")>
    Public Property ParentSPApplicationMetaStoreNodeInstanceID As Guid
        Get
            Return _ParentSPApplicationMetaStoreNodeInstanceID
        End Get
        Set(value As Guid)
            _ParentSPApplicationMetaStoreNodeInstanceID = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable: Nothing means no node ID is set.
    ''' </summary>
    Private _SPApplicationMetaStoreNodeID As Nullable(Of Guid)
    <JsonProperty("M")>
    <DataMember(Name:="M")>
    Public Property SPApplicationMetaStoreNodeID As Nullable(Of Guid)
        Get
            Return _SPApplicationMetaStoreNodeID
        End Get
        Set(value As Nullable(Of Guid))
            _SPApplicationMetaStoreNodeID = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so an instance can have no position at all, which is distinct from position 0.
    ''' </summary>
    Private _Ordinal As Nullable(Of Integer)
    <JsonProperty("O")>
    <DataMember(Name:="O")>
    Public Property Ordinal As Nullable(Of Integer)
        Get
            Return _Ordinal
        End Get
        Set(value As Nullable(Of Integer))
            _Ordinal = value
        End Set
    End Property


    Private _LevelType As String
    <JsonProperty("L")>
    <DataMember(Name:="L")>
    Public Property LevelType As String
        Get
            Return _LevelType
        End Get
        Set(value As String)
            _LevelType = value
        End Set
    End Property

    Private _LevelSpecifier As String
    ''' <summary>
    ''' LS is the one two-letter key, and it must stay distinct from L, which LevelType uses.
    ''' </summary>
    <JsonProperty("LS")>
    <DataMember(Name:="LS")>
    Public Property LevelSpecifier As String
        Get
            Return _LevelSpecifier
        End Get
        Set(value As String)
            _LevelSpecifier = value
        End Set
    End Property

    Private _Tag As String
    <JsonProperty("T")>
    <DataMember(Name:="T")>
    Public Property Tag As String
        Get
            Return _Tag
        End Get
        Set(value As String)
            _Tag = value
        End Set
    End Property


    Private _ValueKind As String
    <JsonProperty("K")>
    <DataMember(Name:="K")>
    Public Property ValueKind As String
        Get
            Return _ValueKind
        End Get
        Set(value As String)
            _ValueKind = value
        End Set
    End Property

    ''' <summary>
    ''' Not serialized, so a deserialized instance starts with Nothing here until code sets it.
    ''' </summary>
    Private _OriginalValueKind As String
    <JsonIgnore>
    <IgnoreDataMember>
    Public Property OriginalValueKind As String
        Get
            Return _OriginalValueKind
        End Get
        Set(value As String)
            _OriginalValueKind = value
        End Set
    End Property

    ''' <summary>
    ''' Text form of the value; BinaryValue holds a byte form beside it, and the two are serialized
    ''' independently.
    ''' </summary>
    Private _SerializedValue As String
    <JsonProperty("S")>
    <DataMember(Name:="S")>
    Public Property SerializedValue As String
        Get
            Return _SerializedValue
        End Get
        Set(value As String)
            _SerializedValue = value
        End Set
    End Property

    Private _OriginalSerializedValue As String
    <JsonIgnore>
    <IgnoreDataMember>
    Public Property OriginalSerializedValue As String
        Get
            Return _OriginalSerializedValue
        End Get
        Set(value As String)
            _OriginalSerializedValue = value
        End Set
    End Property

    Private _DisplayValue As String
    <JsonIgnore>
    <IgnoreDataMember>
    Public Property DisplayValue As String
        Get
            Return _DisplayValue
        End Get
        Set(value As String)
            _DisplayValue = value
        End Set
    End Property

    ''' <summary>
    ''' Newtonsoft writes byte arrays as base64 strings, so binary values grow by about a third in
    ''' JSON.
    ''' </summary>
    Private _BinaryValue As Byte()
    <JsonProperty("B")>
    <DataMember(Name:="B")>
    Public Property BinaryValue As Byte()
        Get
            Return _BinaryValue
        End Get
        Set(value As Byte())
            _BinaryValue = value
        End Set
    End Property

    Private _VersionKey As String
    <JsonProperty("V")>
    <DataMember(Name:="V")>
    Public Property VersionKey As String
        Get
            Return _VersionKey
        End Get
        Set(value As String)
            _VersionKey = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as D, so a deleted instance still appears in payloads, carrying this flag as
    ''' True.
    ''' </summary>
    Private _IsDeleted As Boolean = False
    <JsonProperty("D")>
    <DataMember(Name:="D")>
    Public Property IsDeleted As Boolean
        Get
            Return _IsDeleted
        End Get
        Set(value As Boolean)
            _IsDeleted = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False and is never serialized, so every deserialized instance reads False until
    ''' code sets it.
    ''' </summary>
    Private _ValueNotLoaded As Boolean = False
    <JsonIgnore>
    <IgnoreDataMember>
    Public Property ValueNotLoaded As Boolean
        Get
            Return _ValueNotLoaded
        End Get
        Set(value As Boolean)
            _ValueNotLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Has the same memory-only False default as ValueNotLoaded.
    ''' </summary>
    Private _RetrievedFromStorage As Boolean = False
    <JsonIgnore>
    <IgnoreDataMember>
    Public Property RetrievedFromStorage As Boolean
        Get
            Return _RetrievedFromStorage
        End Get
        Set(value As Boolean)
            _RetrievedFromStorage = value
        End Set
    End Property

End Class

''' <summary>
''' Both fields are public and never initialized, so each is Nothing until a caller assigns a list;
''' readers must check before iterating.
''' </summary>
Public Class MetaStoreNodeInstanceResult
    Public Instances As List(Of MetaStoreNodeInstance)
    Public ToDelete As List(Of Guid)
End Class
