Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports Newtonsoft.Json
'''<summary>Base class for all collection-type objects</summary>
Public MustInherit Class MetaStoreNode
    Inherits CrossAppDomainObject

#Region "Node Type / Specifier"
    Public MustOverride ReadOnly Property NodeType As MetaStoreNodeType

    ''' <summary>
    ''' Implementations receive the tree root and their direct parent; InitializeChildNodes
    ''' passes the container as parent.
    ''' </summary>
    Public MustOverride Function Initialize(context As AppRuntimeContext, root As MetaStoreNode, parent As MetaStoreNode, Optional removeNonRootValues As Boolean = False) As OperationResult(Of Boolean)
#End Region

#Region "Thread-safety"
    ''' <summary>
    ''' Shared, so one lock object serves every node instance and every derived type.
    ''' </summary>
    Protected Shared InitLock As New Object
    ' **************************************************************************************************
    ' There is currently no de-initialization: Simply set Me.IsInitialized = False before calling Initialize(true)!
    ' **************************************************************************************************
#End Region

#Region "Structure"
    Public Overridable Property InstanceID As Guid
    Public Overridable Property NodeInstanceID As Guid?
    Public Overridable Property LexicalKey As String
    Public Overridable Property OriginalLexicalKey As String

    Public Overridable Property NodeSpecifier As String
    ''' <summary> Description of the node. The description is stored with the metadata of the node and typically used in tools </summary>
    Public Overridable Property Caption As String
    Public Overridable Property LocalizedCaptions As New Dictionary(Of String, String)

    ''' <summary> Description of the node. The description is stored with the metadata of the node and typically used in tools </summary>
    Public Overridable Property Description As String
    Public Overridable Property LocalizedDescriptions As New Dictionary(Of String, String)


    Public Overridable Property IsHidden As Boolean = False
    Public Overridable Property IsLocked As Boolean = False
    Public Overridable Property IsRequired As Boolean = False
    Public Overridable Property IsRetired As Boolean = False
    Public Overridable Property IsDeleted As Boolean = False
    Public Overridable Property Target As PropertyTarget = PropertyTarget.AppInstance
    Public Overridable Property IsInitialized As Boolean

    Public Overridable Property Context As AppRuntimeContext
    Public Overridable Property Ordinal As Integer
    Public Overridable Property ResourceKey As String

#Region "Storage"
#End Region

#Region "Parent-Child Structure"
    Public Overridable Property Parent As MetaStoreNode
    Public Overridable Property Root As MetaStoreNode
    '''<summary>Child nodes. Insertion is ordered so that we can index into the dictionary using either a key or a ordinal value. Key results in dictionary lookup, ordinal value in List[] lookup</summary>
    Public Overridable Property ChildNodes As New OrderedDictionary(Of MetaStoreNode)

    ''' <summary>
    ''' Signature of the InitializePre and InitializePost hooks. A result whose Result is False
    ''' stops initialization of the remaining siblings.
    ''' </summary>
    Public Delegate Function NodeInitializer(context As AppRuntimeContext, root As MetaStoreNode, parent As MetaStoreNode) As OperationResult(Of Boolean)

    ''' <summary>Code to be run by a container object prior to initializing this object.</summary>
    Public Overridable Property InitializePre As NodeInitializer

    ''' <summary>Code to be run by a container object after initializing this object.</summary>
    Public Overridable Property InitializePost As NodeInitializer

#End Region

#Region "Scripting base"
#End Region

#Region "MetaStore Values"
    ''' <summary>Indication of the access levels allowed by the object</summary>
    Public Overridable Property AccessLevel As AccessLevel = AccessLevel.Basic

    ''' <summary>Allows comma-separated exclusion of contained components from default inclusion.</summary>
    Public Overridable Property ExcludedComponents As String

    ''' <summary>Indicates the level at which a value has been set. Higher levels will overwrite values set at lower levels </summary>
    <DataMember(Name:="L")>
    Public Overridable Property Level As ValueLevel = ValueLevel.Root

    ''' <summary>Name of the level at which a value has been set. Set to "Default" for the Level.Root </summary>
    <DataMember(Name:="LS")>
    Public Overridable Property LevelSpecifier As String = String.Empty


#End Region
#End Region

#Region "Instance Creation"
#End Region


    ''' <summary>
    ''' Copies settings from attributes on the given member. Each attribute overwrites its
    ''' property only when present, so absent attributes leave earlier values in place. Always
    ''' returns an OK result holding True.
    ''' </summary>
    Public Overridable Function InitializeMember(m As MemberInfo) As OperationResult(Of Boolean)

        Dim idatt As IDAttribute = m.GetCustomAttribute(Of IDAttribute)
        If idatt IsNot Nothing Then
            Me.InstanceID = idatt.ID
        End If

        Dim captionatt As CaptionAttribute = m.GetCustomAttribute(Of CaptionAttribute)
        If captionatt IsNot Nothing Then
            Me.Caption = captionatt.Caption
        End If

        Dim descriptionatt As DescriptionAttribute = m.GetCustomAttribute(Of DescriptionAttribute)
        If descriptionatt IsNot Nothing Then
            Me.Description = descriptionatt.Description
        End If

        Dim ordinalatt As OrdinalAttribute = m.GetCustomAttribute(Of OrdinalAttribute)
        If ordinalatt IsNot Nothing Then
            Me.Ordinal = ordinalatt.Ordinal
        End If


        Dim requiredatt As RequiredAttribute = m.GetCustomAttribute(Of RequiredAttribute)
        If requiredatt IsNot Nothing Then
            Me.IsRequired = requiredatt.Required
        End If

        Dim accatt As AccessAttribute = m.GetCustomAttribute(Of AccessAttribute)
        If accatt IsNot Nothing Then
            Me.AccessLevel = accatt.AccessLevel
        End If

        Dim excludeatt As ExcludeComponentsAttribute = m.GetCustomAttribute(Of ExcludeComponentsAttribute)
        If excludeatt IsNot Nothing Then
            Me.ExcludedComponents = excludeatt.ComponentNames
        End If

        Dim resourcekeyatt As ResourceKeyAttribute = m.GetCustomAttribute(Of ResourceKeyAttribute)
        If resourcekeyatt IsNot Nothing Then
            Me.ResourceKey = resourcekeyatt.Key
        End If

        Dim hiddenatt As HiddenComponentAttribute = m.GetCustomAttribute(Of HiddenComponentAttribute)
        If hiddenatt IsNot Nothing Then
            Me.IsHidden = hiddenatt.IsHidden
        End If

        Return True
    End Function

#Region "Querying"

    ''' <summary>
    ''' Dot-joined LexicalKeys from the topmost ancestor down, built recursively. For example,
    ''' "Db" under "App" under a parentless "Root" gives "Root.App.Db". A node without a parent
    ''' returns its own LexicalKey.
    ''' </summary>
    Public ReadOnly Property Path As String
        Get

            If Me.Parent IsNot Nothing Then
                Return $"{Me.Parent.Path}.{Me.LexicalKey}"
            End If

            Return Me.LexicalKey

        End Get
    End Property

    ''' <summary>
    ''' The default ignores path and always returns this node.
    ''' </summary>
    Public Overridable Function Find(path As String) As MetaStoreNode
        ' Default implementation
        Return Me
    End Function

    ''' <summary>
    ''' Also ignores T; the result is this node whether or not it is a T.
    ''' </summary>
    Public Overridable Function Find(Of T As MetaStoreNode)(path As String) As MetaStoreNode
        ' Default implementation
        Return Me
    End Function

#End Region

#Region "Work with MetaStore nodes"
#End Region

    Public ReadOnly Property IsProperty As Boolean
        Get
            Return Me.GetType.IsSubclassOfGenericType(GetType(MetaStoreProperty(Of )))
        End Get
    End Property

    Public ReadOnly Property IsContainer As Boolean
        Get
            Return Me.GetType.IsSubclassOfType(GetType(MetaStoreContainer))
        End Get
    End Property

    Public ReadOnly Property IsDictionary As Boolean
        Get
            Return Me.GetType.IsSubclassOfGenericType(GetType(MetaStoreDictionary(Of )))
        End Get
    End Property

    ''' <summary>
    ''' Full name including namespace, taken from the runtime type, so derived classes report
    ''' their own name.
    ''' </summary>
    Public ReadOnly Property SafeTypeName As String
        Get
            Return Me.GetType.FullName
        End Get
    End Property

#Region "Private Methods"

    ''' <summary>
    ''' Initializes the direct children of current in ChildNodes order. Each child runs
    ''' InitializePre, then Initialize, then InitializePost, with current as parent and the same
    ''' root. Only Result is checked, not Status. The first False result is returned at once:
    ''' later children are not initialized and earlier ones stay initialized.
    ''' </summary>
    Friend Shared Function InitializeChildNodes(current As MetaStoreNode, context As AppRuntimeContext, root As MetaStoreNode, Optional removeNonRootValues As Boolean = False) As OperationResult(Of Boolean)
        For Each node In current.ChildNodes
            Dim r As OperationResult(Of Boolean)

            ' Call Init Method before initializing the node
            If node.InitializePre IsNot Nothing Then

                r = node.InitializePre.Invoke(context, root, current)
                If r.Result = False Then
                    Return r
                End If

            End If

            ' removeNonRootValues is passed on unchanged; the hooks do not receive it.
            r = node.Initialize(context, root, current, removeNonRootValues)
            If r.Result = False Then
                Return r
            End If

            If node.InitializePost IsNot Nothing Then

                r = node?.InitializePost.Invoke(context, root, current)
                If r.Result = False Then
                    Return r
                End If

            End If

        Next

        ' Reached when every child succeeded or there are no children; True widens to an OK
        ' result.
        Return True

    End Function

#End Region


End Class
