' Defines an abstract base for a hosted app: subclasses supply its identity, metadata and
' lifecycle operations, and the shared code here converts its settings tree to and from flat
' MetaStoreNodeInstance records. Loading starts in BindMetaStoreNodeInstances, which groups
' records by parent id and walks the Settings tree from the root. Each node is matched to its
' record, the record id is stamped into NodeInstanceID, and property values are loaded; originals
' can then be snapshotted for change tracking. Saving runs the other way:
' GetMetaStoreNodeInstancesFromSettingsObject walks the tree, emitting one record per live node or
' value plus a list of stored ids to delete, and GetChangeSet filters those records down to new or
' changed ones. Values, dictionary items and their operations are reached by member name through
' DynamicGet, DynamicSet and DynamicInvoke, so those names must exist on the settings types.
' InitLock serializes binding and the first build of the shared resource cache.
Imports System.Data
Imports System.IO
Imports System.Reflection

Public MustInherit Class App
    Inherits CrossAppDomainObject

    ''' <summary>
    ''' Every record built by the Visit methods carries this id as its SPApplicationID.
    ''' </summary>
    Public MustOverride ReadOnly Property InstanceID As Guid

    Public MustOverride ReadOnly Property LexicalKey As String

    Public MustOverride ReadOnly Property InstancingMode As AppInstancingMode

    Public MustOverride ReadOnly Property SupportedIsolationLevels As AppIsolationLevel

    Public MustOverride ReadOnly Property Name As String

    Public MustOverride ReadOnly Property Version As Version

    Public MustOverride ReadOnly Property NuGetPackageID As String

    Public MustOverride ReadOnly Property State As AppState

    Public MustOverride ReadOnly Property ImageBytes As Byte()

    Public MustOverride ReadOnly Property Description As String

    ''' <summary>
    ''' Root of the tree that both the Bind and Visit walks use; each walk reads this property
    ''' afresh, so a bind only affects the object returned at that moment.
    ''' </summary>
    Public MustOverride ReadOnly Property Settings As MetaStoreNode

    ''' <summary>
    ''' GetResources takes its resource type and assembly from this type.
    ''' </summary>
    Public MustOverride ReadOnly Property SettingsRootType As Type

    Public MustOverride ReadOnly Property DefaultProperties As SortedDictionary(Of String, String)

    Public MustOverride ReadOnly Property TypesWithAppMethods As IEnumerable(Of Type)

    Public MustOverride ReadOnly Property ScriptDefaultImports As IEnumerable(Of String)

    Public MustOverride ReadOnly Property ScriptDefaultReferences As IEnumerable(Of Type)

    Public MustOverride ReadOnly Property Components As List(Of AppComponentInfo)

    Public MustOverride ReadOnly Property AppDependencies As List(Of Guid)

    Public MustOverride ReadOnly Property ValueTagTypes As SortedDictionary(Of String, List(Of String))

    Public MustOverride Function Run(r As AppRuntimeContext) As OperationResult(Of Boolean)

    Public MustOverride Function Pause() As OperationResult(Of Boolean)

    Public MustOverride Function [Stop]() As OperationResult(Of Boolean)

    Public MustOverride Function Restart(r As AppRuntimeContext) As OperationResult(Of Boolean)

    Public MustOverride Function Upgrade(r As AppRuntimeContext) As OperationResult(Of Boolean)

    Public MustOverride Function SupportsTopology(r As AppRuntimeContext) As OperationResult(Of Boolean)

    Public MustOverride Function TopologyChanged(newTopology As Topology, previousTopology As Topology) As OperationResult(Of Boolean)

    Public MustOverride Sub ResetSettings()

    Public MustOverride Function RegisterComponent(component As AppComponent) As OperationResult(Of Boolean)

    ''' <summary>
    ''' The default install hooks succeed and do nothing; returning True relies on OperationResult's
    ''' conversion from Boolean.
    ''' </summary>
    Public Overridable Function InstallPre(r As AppRuntimeContext) As OperationResult(Of Boolean)
        Return True
    End Function

    Public Overridable Function InstallPost(r As AppRuntimeContext) As OperationResult(Of Boolean)
        Return True
    End Function

    ''' <summary>
    ''' Only appInstanceID is used by this default; apiURL, accountKey and securityID are ignored,
    ''' and every other context field keeps its default.
    ''' </summary>
    Public Overridable Function GetRuntimeContextFromAppContextJSON(apiURL As Uri, accountKey As String, securityID As Guid, appInstanceID As Guid) As OperationResult(Of AppRuntimeContext)
        ' no standard implementation for mapping from AppContext JSON to AppRuntimeContext, so we just return an empty AppRuntimeContext
        Return New AppRuntimeContext() With
                {
                    .App = Me,
                    .AppInstance = New AppInstanceInfo With
                    {
                        .InstanceID = appInstanceID
                    }
                }
    End Function


    ''' <summary>
    ''' Must run before RebindInstance, since that method finds its target by the NodeInstanceID
    ''' values this bind stamps into the tree.
    ''' </summary>
    Public Overridable Function BindMetaStoreNodeInstances(instances As List(Of MetaStoreNodeInstance), Optional enableChangeTracking As Boolean = False) As OperationResult(Of Boolean)
        Try
            SyncLock InitLock
                ' The lookup groups records by parent id, and a blank MetaStoreNodeInstance stands
                ' as the root's parent, so the root's record is looked up under that blank
                ' record's InstanceID. A missing key in an ILookup yields an empty sequence, so
                ' nodes without records simply stay unbound.
                BindNode(instances, instances.ToLookup(Function(x) x.ParentSPApplicationMetaStoreNodeInstanceID), Settings, New MetaStoreNodeInstance)

                ' The snapshot is taken only after the whole tree is bound, so it records the
                ' loaded values rather than defaults.
                If enableChangeTracking Then
                    SetOriginalValuesForChangeTracking(Settings)
                End If
            End SyncLock
        Catch ex As Exception
            ' Any exception from binding, including one raised by a dynamically invoked member,
            ' comes back as a failed result instead of propagating.
            Return ex
        End Try

        Return True
    End Function

    Public Overridable Function RebindInstance(instance As MetaStoreNodeInstance, enableChangeTracking As Boolean) As OperationResult(Of Boolean)
        ' The record's parent id is matched against NodeInstanceID values in the tree, so the
        ' target must be a node already bound from storage.
        Dim parentNode As MetaStoreNode = FindParentNode(Settings, instance.ParentSPApplicationMetaStoreNodeInstanceID)

        If parentNode Is Nothing Then
            Return OperationResultModule.FailResult(Of Boolean)("Setting not found")
        ElseIf parentNode.IsProperty Then
            ' Only property nodes hold values; enableChangeTracking is passed on as
            ' setOriginalValues, so the rebound value's originals are refreshed too.
            BindValue(parentNode, instance, enableChangeTracking)
            Return True
        Else
            Return OperationResultModule.FailResult(Of Boolean)("Target of settings rebind is not a value")
        End If
    End Function

    ''' <summary>
    ''' Depth-first search that returns the first node whose NodeInstanceID equals the id, or
    ''' Nothing. Dictionary nodes are searched through their Items, and other nodes through
    ''' ChildNodes.
    ''' </summary>
    Private Function FindParentNode(current As MetaStoreNode, nodeInstanceID As Guid) As MetaStoreNode
        ' NodeInstanceID is nullable, so on an unbound node this comparison yields Nothing, which
        ' If treats as False; unbound nodes therefore never match.
        If current.NodeInstanceID = nodeInstanceID Then
            Return current
        Else
            If current.IsDictionary Then
                For Each item As MetaStoreNode In current.DynamicGet(Of IEnumerable(Of MetaStoreNode))("Items")
                    Dim found As MetaStoreNode = FindParentNode(item, nodeInstanceID)
                    If found IsNot Nothing Then Return found
                Next
            Else
                For Each child As MetaStoreNode In current.ChildNodes
                    Dim found As MetaStoreNode = FindParentNode(child, nodeInstanceID)
                    If found IsNot Nothing Then Return found
                Next
            End If

            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' This records each node's lexical key and each property value's serialized text, script
    ''' text and kind, which GetChangeSet compares against.
    ''' </summary>
    Private Sub SetOriginalValuesForChangeTracking(current As MetaStoreNode)
        current.OriginalLexicalKey = current.LexicalKey

        If current.IsContainer Then
            current.OriginalLexicalKey = current.LexicalKey

            For Each child As MetaStoreNode In current.ChildNodes
                SetOriginalValuesForChangeTracking(child)
            Next
        ElseIf current.IsDictionary Then
            For Each item As MetaStoreNode In current.DynamicGet(Of IEnumerable(Of MetaStoreNode))("Items")
                SetOriginalValuesForChangeTracking(item)
            Next
        ElseIf current.IsProperty Then
            ' Each value object is read and written by member name, so SerializedValue, Kind and
            ' ScriptText must exist on it along with their Original counterparts.
            For Each value As CrossAppDomainObject In current.DynamicGet(Of IEnumerable(Of CrossAppDomainObject))("Values")
                Dim serializedValue As String = value.DynamicGet(Of String)("SerializedValue")
                value.DynamicSet("OriginalSerializedValue", serializedValue)
                Dim kind As ValueKind = value.DynamicGet(Of ValueKind)("Kind")
                value.DynamicSet("OriginalKind", kind)
                value.DynamicSet("OriginalScriptText", value.DynamicGet(Of String)("ScriptText"))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Dispatch checks container, then dictionary, then property; a node that is none of these is
    ''' skipped along with everything beneath it.
    ''' </summary>
    Private Sub BindNode(instances As List(Of MetaStoreNodeInstance), lookup As ILookup(Of Guid, MetaStoreNodeInstance), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        If current.IsContainer Then
            BindContainer(instances, lookup, current, parentInstance)
        ElseIf current.IsDictionary Then
            BindDictionary(instances, lookup, current, parentInstance)
        ElseIf current.IsProperty Then
            BindProperty(instances, lookup, current, parentInstance)
        End If
    End Sub

    Private Sub BindContainer(instances As List(Of MetaStoreNodeInstance), lookup As ILookup(Of Guid, MetaStoreNodeInstance), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        If parentInstance IsNot Nothing Then
            ' A node's record is the first child of the parent record whose
            ' SPApplicationMetaStoreNodeID equals the node's InstanceID, so if duplicates exist,
            ' the first one wins.
            Dim thisinstance As MetaStoreNodeInstance = lookup(parentInstance.InstanceID).FirstOrDefault(Function(x) x.SPApplicationMetaStoreNodeID.HasValue AndAlso x.SPApplicationMetaStoreNodeID.Value = current.InstanceID)

            ' With no matching record, the container and its whole subtree are left unstamped, and
            ' the later visit gives them new ids as unsaved nodes.
            If thisinstance IsNot Nothing Then
                current.NodeInstanceID = thisinstance.InstanceID

                For Each child As MetaStoreNode In current.ChildNodes
                    BindNode(instances, lookup, child, thisinstance)
                Next
            End If
        End If
    End Sub

    Private Sub BindDictionary(instances As List(Of MetaStoreNodeInstance), lookup As ILookup(Of Guid, MetaStoreNodeInstance), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        ' Uses the same matching rule as BindContainer, but parentInstance is dereferenced
        ' directly here.
        Dim thisinstance As MetaStoreNodeInstance = lookup(parentInstance.InstanceID).FirstOrDefault(Function(x) x.SPApplicationMetaStoreNodeID.HasValue AndAlso x.SPApplicationMetaStoreNodeID.Value = current.InstanceID)

        If thisinstance IsNot Nothing Then
            current.NodeInstanceID = thisinstance.InstanceID

            ' Item records are children of the dictionary record and are applied in Ordinal order
            ' so items are created in their stored order; LINQ sorts items with no ordinal before
            ' the rest.
            For Each itemInstance As MetaStoreNodeInstance In lookup(thisinstance.InstanceID).OrderBy(Function(x) x.Ordinal)
                BindDictionaryInstance(instances, lookup, current, itemInstance)
            Next
        End If
    End Sub

    Private Sub BindDictionaryInstance(instances As List(Of MetaStoreNodeInstance), lookup As ILookup(Of Guid, MetaStoreNodeInstance), currentNode As MetaStoreNode, currentInstance As MetaStoreNodeInstance)
        With currentInstance
            ' The record's SerializedValue is passed as the key to the dictionary's own
            ' GetOrCreate, and the returned item node is then stamped with this record's id.
            Dim itemNode As MetaStoreNode = currentNode.DynamicInvoke(Of MetaStoreNode)("GetOrCreate", .SerializedValue)
            itemNode.NodeInstanceID = .InstanceID
            ' An item record with no Ordinal gets 0.
            itemNode.Ordinal = If(.Ordinal, 0)
            currentNode.DynamicInvoke("InitializeInstance", itemNode)

            For Each child As MetaStoreNode In itemNode.ChildNodes
                ' An item's children are matched under the item's own record, not the dictionary
                ' record, which mirrors VisitDictionary writing items with the dictionary as
                ' parent and their children under the item.
                BindNode(instances, lookup, child, currentInstance)
            Next
        End With
    End Sub

    Private Sub BindProperty(instances As List(Of MetaStoreNodeInstance), lookup As ILookup(Of Guid, MetaStoreNodeInstance), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        Dim thisinstance As MetaStoreNodeInstance = lookup(parentInstance.InstanceID).FirstOrDefault(Function(x) x.SPApplicationMetaStoreNodeID.HasValue AndAlso x.SPApplicationMetaStoreNodeID.Value = current.InstanceID)

        If thisinstance IsNot Nothing Then
            current.NodeInstanceID = thisinstance.InstanceID

            ' Every child record of a property record is treated as a value. Originals are not set
            ' here, because BindMetaStoreNodeInstances takes its snapshot over the whole tree
            ' afterwards.
            For Each valueInstance As MetaStoreNodeInstance In lookup(thisinstance.InstanceID)
                BindValue(current, valueInstance, False)
            Next
        End If
    End Sub

    Private Sub BindValue(currentNode As MetaStoreNode, currentInstance As MetaStoreNodeInstance, Optional setOriginalValues As Boolean = False)
        With currentInstance
            ' An unrecognized LevelType letter leaves the level at Root, and an unrecognized
            ' ValueKind letter leaves the kind at SpecifiedValue.
            Dim level As ValueLevel = ValueLevel.Root
            Dim kind As ValueKind

            Select Case .LevelType
                Case "X" : level = ValueLevel.UseContext
                Case "R" : level = ValueLevel.Root
                Case "A" : level = ValueLevel.App
                Case "V" : level = ValueLevel.AppVersion
                Case "I" : level = ValueLevel.AppInstance
                Case "D" : level = ValueLevel.DeploymentGroup
                Case "G" : level = ValueLevel.HostGroup
                Case "H" : level = ValueLevel.Host
                Case "C" : level = ValueLevel.SPAccount
                Case "B" : level = ValueLevel.SPAccountGroup
                Case "S" : level = ValueLevel.SPAccountNode
                Case "W" : level = ValueLevel.SPWorkstation
                Case "U" : level = ValueLevel.Agent
            End Select

            kind = ValueKind.SpecifiedValue

            ' For example, a record with LevelType "H", ValueKind "S" and a script in
            ' SerializedValue resolves to Host and Script, so SetValueAsScript receives the text
            ' and SetNodeInstanceID then records the record's id at that level.
            Select Case .ValueKind
                Case "N" : kind = ValueKind.Empty
                Case "D" : kind = ValueKind.UseRoot
                Case "V" : kind = ValueKind.SpecifiedValue
                Case "S" : kind = ValueKind.Script
                ' The "X" (Deleted) kind matches none of the cases below, so such a record sets
                ' nothing on the node.
                Case "X" : kind = ValueKind.Deleted
            End Select

            Select Case kind
                Case ValueKind.Empty
                    ' At Root level, an Empty or specified record only records its instance id; no
                    ' value is applied for that level.
                    If level = ValueLevel.Root Then
                        currentNode.DynamicInvoke("SetNodeInstanceID", level, .LevelSpecifier, .Tag, .InstanceID)
                    Else
                        currentNode.DynamicInvoke("SetValueAsEmpty", level, .LevelSpecifier, .Tag)
                    End If
                Case ValueKind.SpecifiedValue
                    If level = ValueLevel.Root Then
                        currentNode.DynamicInvoke("SetNodeInstanceID", level, .LevelSpecifier, .Tag, .InstanceID)
                    ' A value whose content was not loaded gets only its display text, plus the
                    ' flag passed as True.
                    ElseIf .ValueNotLoaded Then
                        currentNode.DynamicInvoke("SetValueAsNotLoaded", .DisplayValue, level, .LevelSpecifier, .Tag, .InstanceID, True)
                    Else
                        ' setOriginalValues is forwarded here, so the callee can record originals
                        ' for specified values itself.
                        currentNode.DynamicInvoke("SetValueFromSerializedString", .SerializedValue, level, .LevelSpecifier, .Tag, .InstanceID, True, setOriginalValues)
                    End If
                Case ValueKind.UseRoot
                    currentNode.DynamicInvoke("SetValueAsUseRoot", level, .LevelSpecifier, .Tag)
                    currentNode.DynamicInvoke("SetNodeInstanceID", level, .LevelSpecifier, .Tag, .InstanceID)
                Case ValueKind.Script
                    currentNode.DynamicInvoke("SetValueAsScript", .SerializedValue, level, .LevelSpecifier, .Tag)
                    currentNode.DynamicInvoke("SetNodeInstanceID", level, .LevelSpecifier, .Tag, .InstanceID)
            End Select

            ' Script and Use Default entries record their originals here, as
            ' SetValueFromSerializedString does for specified values.
            If setOriginalValues AndAlso (kind = ValueKind.UseRoot OrElse kind = ValueKind.Script) Then
                ' The value at this level is fetched after it has been set above, so the Set calls
                ' must run first or there is nothing to update.
                Dim value As CrossAppDomainObject = currentNode.DynamicInvoke(Of CrossAppDomainObject)("ValueAtLevel", level, .LevelSpecifier, .Tag, False)
                value.DynamicSet("OriginalKind", kind)
                value.DynamicSet("OriginalScriptText", .SerializedValue)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The tree is visited into a fresh list, so each call produces a complete snapshot of the
    ''' current settings.
    ''' </summary>
    Public Function GetMetaStoreNodeInstancesFromSettingsObject() As OperationResult(Of MetaStoreNodeInstanceResult)
        Try
            Dim instances As New List(Of MetaStoreNodeInstance)
            Dim toDelete As New List(Of Guid)

            ' The root gets no parent record; VisitContainer leaves the parent id unset in that
            ' case. Any exception from the walk comes back as a failed result.
            VisitNode(instances, toDelete, Settings, Nothing)

            Return New MetaStoreNodeInstanceResult With {.Instances = instances, .ToDelete = toDelete}
        Catch ex As Exception
            Return ex
        End Try
    End Function

    ''' <summary>
    ''' A record is included if it was never stored, if its kind changed, or, for value ("V") and
    ''' dictionary-item ("I") records, if its text changed. For example, a stored "V" record with
    ''' ValueKind "V" in both fields, SerializedValue "10" and OriginalSerializedValue "12" reaches
    ''' the third test and is included.
    ''' </summary>
    Public Function GetChangeSet(allInstances As IEnumerable(Of MetaStoreNodeInstance)) As IEnumerable(Of MetaStoreNodeInstance)
        Dim changes As New List(Of MetaStoreNodeInstance)

        For Each instance As MetaStoreNodeInstance In allInstances
            If Not instance.RetrievedFromStorage Then
                changes.Add(instance)
            ElseIf instance.ValueKind <> instance.OriginalValueKind Then
                changes.Add(instance)
            ElseIf Not instance.ValueNotLoaded AndAlso {"V", "I"}.Contains(instance.InstanceType.ToUpper) AndAlso instance.ValueKind <> ValueKind.Empty.EnumValue AndAlso instance.SerializedValue.ValueOrEmpty <> instance.OriginalSerializedValue.ValueOrEmpty Then
                changes.Add(instance)
            End If
        Next

        Return changes
    End Function

    ' hostied within the assembly with the Settings class
    Private Shared ResourceCache As ResourceCacheInfo

    ''' <summary>
    ''' Used by binding and by GetResources. The lock is per instance, while ResourceCache is Shared
    ''' across the AppDomain.
    ''' </summary>
    Public InitLock As New Object

    ''' <summary>
    ''' The cache is Shared, so it is built once per AppDomain under double-checked locking, and
    ''' published only once it is filled.
    ''' </summary>
    Public Overridable Function GetResources() As ResourceCacheInfo
        If ResourceCache Is Nothing Then
            SyncLock InitLock
                If ResourceCache Is Nothing Then
                    Dim cache As New ResourceCacheInfo

                    With cache
                        .ResourceType = SettingsRootType.GetTypeInfo
                        .ResourceAssembly = .ResourceType.Assembly
                        ' The prefix is the resource assembly's simple name in upper case.
                        .ResourcePrefix = .ResourceAssembly.GetName.Name.ToUpper
                        .ResourceMap = New Dictionary(Of String, String)

                        For Each name As String In .ResourceAssembly.GetManifestResourceNames
                            ' Keys are upper-cased manifest names mapping back to their actual
                            ' spelling, so callers can look resources up without regard to case.
                            .ResourceMap.Add(name.ToUpper, name)
                        Next

                    End With

                    ResourceCache = cache
                End If
            End SyncLock
        End If

        Return ResourceCache
    End Function

#Region "Private methods to perform the 'File -> Store' extraction process"

    Private Sub VisitNode(instances As List(Of MetaStoreNodeInstance), todelete As List(Of Guid), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        ' The deleted check comes first, so a deleted node of any kind contributes only ids to
        ' delete and never a record.
        If current.IsDeleted Then
            If current.IsDeleted Then
                VisitDeleted(current, todelete)
            End If
        ElseIf current.IsContainer Then
            VisitContainer(instances, todelete, current, parentInstance)
        ElseIf current.IsDictionary Then
            VisitDictionary(instances, todelete, current, parentInstance)
        ElseIf current.IsProperty Then
            VisitProperty(instances, todelete, current, parentInstance)
        End If
    End Sub

    Private Sub VisitContainer(instances As List(Of MetaStoreNodeInstance), toDelete As List(Of Guid), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        Dim thisinstance = New MetaStoreNodeInstance

        With thisinstance
            ' A node counts as stored when binding stamped it; otherwise it gets a new id and is
            ' included by GetChangeSet as new.
            .RetrievedFromStorage = Not current.NodeInstanceID Is Nothing
            .InstanceID = If(current.NodeInstanceID, Guid.NewGuid)
            .SPApplicationID = InstanceID
            ' A container whose parent is a dictionary is a dictionary item ("I"), otherwise "C".
            ' The root has no Parent, so the null-conditional yields Nothing, which If treats as
            ' False, and the root becomes "C".
            .InstanceType = If(current.Parent?.IsDictionary, "I", "C")
            If parentInstance IsNot Nothing Then .ParentSPApplicationMetaStoreNodeInstanceID = parentInstance.InstanceID
            .SPApplicationMetaStoreNodeID = current.InstanceID
            .Ordinal = current.Ordinal
            .LevelType = current.Level.EnumValue
            .LevelSpecifier = current.LevelSpecifier
            .Tag = String.Empty
            .ValueKind = ValueKind.SpecifiedValue.EnumValue
            .OriginalValueKind = ValueKind.SpecifiedValue.EnumValue
            ' For an item, the lexical key and its tracked original are what GetChangeSet
            ' compares.
            .SerializedValue = current.LexicalKey
            .OriginalSerializedValue = current.OriginalLexicalKey
            .DisplayValue = current.LexicalKey
        End With

        instances.Add(thisinstance)

        For Each child In current.ChildNodes
            VisitNode(instances, toDelete, child, thisinstance)
        Next
    End Sub

    Private Sub VisitDictionary(instances As List(Of MetaStoreNodeInstance), toDelete As List(Of Guid), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        Dim thisinstance = New MetaStoreNodeInstance

        With thisinstance
            .RetrievedFromStorage = Not current.NodeInstanceID Is Nothing
            .InstanceID = If(current.NodeInstanceID, Guid.NewGuid)
            .SPApplicationID = InstanceID
            .InstanceType = "D"
            ' Unlike VisitContainer, this assumes a parent record exists.
            .ParentSPApplicationMetaStoreNodeInstanceID = parentInstance.InstanceID
            .SPApplicationMetaStoreNodeID = current.InstanceID
            .Ordinal = current.Ordinal
            .LevelType = current.Level.EnumValue
            .LevelSpecifier = current.LevelSpecifier
            .Tag = String.Empty
            .ValueKind = ValueKind.SpecifiedValue.EnumValue
            .OriginalValueKind = ValueKind.SpecifiedValue.EnumValue
            .SerializedValue = current.LexicalKey
            .OriginalSerializedValue = current.OriginalLexicalKey
            .DisplayValue = current.LexicalKey
        End With

        instances.Add(thisinstance)

        ' Items are visited as child nodes with the dictionary record as their parent, which is
        ' the shape BindDictionary reads back.
        For Each child As MetaStoreNode In current.DynamicGet(Of IEnumerable)("Items")
            VisitNode(instances, toDelete, child, thisinstance)
        Next

        ' Removed items contribute only stored ids to delete.
        For Each child As MetaStoreNode In current.DynamicGet(Of IEnumerable)("DeletedItems")
            VisitDeleted(child, toDelete)
        Next
    End Sub

    Private Sub VisitProperty(instances As List(Of MetaStoreNodeInstance), toDelete As List(Of Guid), current As MetaStoreNode, parentInstance As MetaStoreNodeInstance)
        Dim thisinstance As New MetaStoreNodeInstance

        With thisinstance
            .RetrievedFromStorage = Not current.NodeInstanceID Is Nothing
            .InstanceID = If(current.NodeInstanceID, Guid.NewGuid)
            .SPApplicationID = InstanceID
            .InstanceType = "P"
            .ParentSPApplicationMetaStoreNodeInstanceID = parentInstance.InstanceID
            .SPApplicationMetaStoreNodeID = current.InstanceID
            .Ordinal = current.Ordinal
            .LevelType = current.Level.EnumValue
            .LevelSpecifier = current.LevelSpecifier
            .Tag = String.Empty
            .ValueKind = ValueKind.SpecifiedValue.EnumValue
            .OriginalValueKind = ValueKind.SpecifiedValue.EnumValue
            .SerializedValue = current.LexicalKey
            ' For property records, the original equals the current lexical key.
            .OriginalSerializedValue = current.LexicalKey
            .DisplayValue = current.LexicalKey
        End With

        instances.Add(thisinstance)

        ' Values are fetched untyped and skipped when Nothing.
        Dim definedValues As Object = current.DynamicGet("Values")

        If Not definedValues Is Nothing Then
            For Each child In CType(definedValues, IEnumerable(Of CrossAppDomainObject))
                VisitValue(instances, toDelete, child, thisinstance.InstanceID)
            Next
        End If

        ' Removed values contribute their NodeInstanceID to the deletions.
        definedValues = current.DynamicGet("DeletedValues")

        If Not definedValues Is Nothing Then
            For Each child In CType(definedValues, IEnumerable)
                toDelete.Add(CType(child, CrossAppDomainObject).DynamicGet(Of Guid)("NodeInstanceID"))
            Next
        End If
    End Sub

    Private Sub VisitValue(instances As List(Of MetaStoreNodeInstance), toDelete As List(Of Guid), current As CrossAppDomainObject, parentInstanceID As Guid)
        Dim isDeleted As Boolean = current.DynamicGet(Of Boolean)("IsDeleted")
        ' Guid.Empty marks a value that was never stored, so a deleted value with that id needs
        ' nothing removed and is simply dropped.
        Dim nodeInstanceID As Guid = current.DynamicGet(Of Guid)("NodeInstanceID")

        If isDeleted Then
            If nodeInstanceID <> Guid.Empty Then
                toDelete.Add(nodeInstanceID)
            End If
        Else
            Dim thislevel As ValueLevel = current.DynamicGet(Of ValueLevel)("Level")
            Dim thisinstance As New MetaStoreNodeInstance

            With thisinstance
                .RetrievedFromStorage = Not nodeInstanceID = Guid.Empty
                .InstanceID = If(nodeInstanceID <> Guid.Empty, nodeInstanceID, Guid.NewGuid)
                .SPApplicationID = InstanceID
                .ParentSPApplicationMetaStoreNodeInstanceID = parentInstanceID
                .InstanceType = "V"
                ' Values are tied to their property only through the parent id; they have no
                ' schema node and no ordinal.
                .SPApplicationMetaStoreNodeID = Nothing
                .Ordinal = Nothing
                .LevelType = thislevel.EnumValue
                .LevelSpecifier = current.DynamicGet(Of String)("LevelSpecifier")
                .Tag = current.DynamicGet(Of String)("Tag")
                .ValueNotLoaded = current.DynamicGet(Of Boolean)("ValueNotLoaded")
                Dim thiskind As ValueKind = current.DynamicGet(Of ValueKind)("Kind")
                .ValueKind = thiskind.EnumValue
                Dim originalKind As ValueKind = current.DynamicGet(Of ValueKind)("OriginalKind")
                .OriginalValueKind = originalKind.EnumValue

                ' Only specified and script kinds carry text; for other kinds the serialized,
                ' original and display fields stay unset.
                Select Case thiskind
                    Case ValueKind.SpecifiedValue
                        .SerializedValue = current.DynamicGet(Of String)("SerializedValue")
                        .OriginalSerializedValue = current.DynamicGet(Of String)("OriginalSerializedValue")
                        .DisplayValue = current.DynamicGet(Of String)("DisplayValue")
                    Case ValueKind.Script
                        Dim scripText As String = current.DynamicGet(Of String)("ScriptText")
                        .SerializedValue = scripText
                        .OriginalSerializedValue = current.DynamicGet(Of String)("OriginalScriptText")
                        ' Splitting on the CR and LF characters counts lines: "a" & vbLf & "b"
                        ' gives 2 pieces and the display text "<Script (2 lines)>", while a text
                        ' with no line breaks gives "<Script (1 line)>".
                        Dim lineCount = scripText.Split(vbNewLine.ToCharArray).Length
                        .DisplayValue = $"<Script ({lineCount} line{If(lineCount = 1, "", "s")})>"
                End Select
            End With

            instances.Add(thisinstance)
        End If
    End Sub

    Private Shared Sub VisitDeleted(current As MetaStoreNode, toDelete As List(Of Guid))
        ' A deleted node that was never stored needs nothing removed, so it and its subtree are
        ' skipped.
        If Not current.NodeInstanceID Is Nothing Then
            ' the node was loaded from storage; mark for delete
            toDelete.Add(current.NodeInstanceID.Value)

            If current.IsProperty Then
                ' add any values loaded from storage for this property to toDelete
                Dim definedValues As Object = current.DynamicGet("Values")

                If Not definedValues Is Nothing Then
                    For Each value In CType(definedValues, IEnumerable)
                        Dim id As Guid = CType(value, CrossAppDomainObject).DynamicGet(Of Guid)("NodeInstanceID")
                        ' Values that were never stored have an empty id and are left out.
                        If id <> Guid.Empty Then toDelete.Add(id)
                    Next
                End If

                ' do the same for deleted values
                definedValues = current.DynamicGet("DeletedValues")

                If Not definedValues Is Nothing Then
                    For Each value In CType(definedValues, IEnumerable)
                        Dim id As Guid = CType(value, CrossAppDomainObject).DynamicGet(Of Guid)("NodeInstanceID")
                        If id <> Guid.Empty Then toDelete.Add(id)
                    Next
                End If

            Else
                ' Non-property nodes recurse through ChildNodes, so stored descendants are deleted
                ' along with their parent.
                For Each child As MetaStoreNode In current.ChildNodes
                    VisitDeleted(child, toDelete)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the NodeInstanceID of each entry in a property's Values to toDelete, without checking
    ''' for empty ids.
    ''' </summary>
    Private Shared Sub VisitDeletedValues(current As MetaStoreNode, toDelete As List(Of Guid))
        ' add any values loaded from storage for this property to toDelete
        Dim definedValues As Object = current.DynamicGet("Values")

        If Not definedValues Is Nothing Then
            For Each value In CType(definedValues, IEnumerable)
                toDelete.Add(CType(value, CrossAppDomainObject).DynamicGet(Of Guid)("NodeInstanceID"))
            Next
        End If
    End Sub

#End Region
End Class
