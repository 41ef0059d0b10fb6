Imports SPOT.AppFramework
Imports Xunit

Public Class StorageTests

    ''' <summary>
    ''' The smallest app: its settings are an AllKinds container; the lifecycle members only answer.
    ''' </summary>
    Private Class TestApp
        Inherits App
        Private ReadOnly _root As New SettingsTests.AllKinds
        Public Sub New()
            _root.Initialize(SettingsTests.Context, _root, Nothing)
        End Sub
        Public Overrides ReadOnly Property Settings As MetaStoreNode = _root
        Public Overrides ReadOnly Property InstanceID As Guid = Guid.Parse("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1AA001}")
        Public Overrides ReadOnly Property LexicalKey As String = "TEST"
        Public Overrides ReadOnly Property InstancingMode As AppInstancingMode = AppInstancingMode.MULTI_INSTANCE
        Public Overrides ReadOnly Property SupportedIsolationLevels As AppIsolationLevel = AppIsolationLevel.PROCESS
        Public Overrides ReadOnly Property Name As String = "Test"
        Public Overrides ReadOnly Property Version As New Version("1.0.0.0")
        Public Overrides ReadOnly Property NuGetPackageID As String
        Public Overrides ReadOnly Property State As AppState = AppState.INITIAL
        Public Overrides ReadOnly Property ImageBytes As Byte()
        Public Overrides ReadOnly Property Description As String
        Public Overrides ReadOnly Property SettingsRootType As Type = GetType(SettingsTests.AllKinds)
        Public Overrides ReadOnly Property DefaultProperties As New SortedDictionary(Of String, String)
        Public Overrides ReadOnly Property TypesWithAppMethods As IEnumerable(Of Type) = New Type() {}
        Public Overrides ReadOnly Property ScriptDefaultImports As IEnumerable(Of String) = New String() {}
        Public Overrides ReadOnly Property ScriptDefaultReferences As IEnumerable(Of Type) = New Type() {}
        Public Overrides ReadOnly Property Components As New List(Of AppComponentInfo)
        Public Overrides ReadOnly Property AppDependencies As New List(Of Guid)
        Public Overrides ReadOnly Property ValueTagTypes As New SortedDictionary(Of String, List(Of String))
        Public Overrides Function Run(r As AppRuntimeContext) As OperationResult(Of Boolean)
            Return True
        End Function
        Public Overrides Function Pause() As OperationResult(Of Boolean)
            Return True
        End Function
        Public Overrides Function [Stop]() As OperationResult(Of Boolean)
            Return True
        End Function
        Public Overrides Function Restart(r As AppRuntimeContext) As OperationResult(Of Boolean)
            Return True
        End Function
        Public Overrides Function Upgrade(r As AppRuntimeContext) As OperationResult(Of Boolean)
            Return True
        End Function
        Public Overrides Function SupportsTopology(r As AppRuntimeContext) As OperationResult(Of Boolean)
            Return True
        End Function
        Public Overrides Function TopologyChanged(newTopology As Topology, previousTopology As Topology) As OperationResult(Of Boolean)
            Return True
        End Function
        Public Overrides Sub ResetSettings()
        End Sub
        Public Overrides Function RegisterComponent(component As AppComponent) As OperationResult(Of Boolean)
            Return True
        End Function
        Public ReadOnly Property Typed As SettingsTests.AllKinds
            Get
                Return _root
            End Get
        End Property
    End Class

    Private Shared ReadOnly Device As String = SettingsTests.Context.AppInstance.InstanceID.ToString

    <Fact>
    Public Sub Records_BindOntoFreshSettingsAndReportOnlyLaterChanges()
        Dim source As New TestApp
        source.Typed.Count.SetValue(ValueLevel.Device, Device, 4)
        source.Typed.Text.SetValue(ValueLevel.Root, String.Empty, "root")
        source.Typed.Rows.InitializeInstance(source.Typed.Rows.GetOrCreate("first"))
        source.Typed.Rows.ItemAt("first").Name.SetValue(ValueLevel.Device, Device, "item")

        Dim extracted = source.GetMetaStoreNodeInstancesFromSettingsObject
        Assert.Equal(ResultStatus.OK, extracted.Status)
        Dim records = extracted.Result.Instances
        Dim countValue = records.Single(Function(r) r.InstanceType = "V" AndAlso r.SerializedValue = "4")
        Assert.Equal("I", countValue.LevelType)
        Assert.Equal("V", countValue.ValueKind)
        Assert.Equal("R", records.Single(Function(r) r.InstanceType = "V" AndAlso r.SerializedValue = "root").LevelType)
        Assert.Equal(records.Count, source.GetChangeSet(records).Count)

        Dim target As New TestApp
        Assert.True(target.BindMetaStoreNodeInstances(records, True).Result)
        Assert.Equal(4, target.Typed.Count.Value)
        Assert.Equal("item", target.Typed.Rows.ItemAt("first").Name.Value)
        Assert.Empty(target.GetChangeSet(target.GetMetaStoreNodeInstancesFromSettingsObject.Result.Instances))

        target.Typed.Count.SetValue(ValueLevel.Device, Device, 5)
        Dim changes = target.GetChangeSet(target.GetMetaStoreNodeInstancesFromSettingsObject.Result.Instances)
        Assert.Equal("5", Assert.Single(changes).SerializedValue)
        Assert.Equal(countValue.InstanceID, changes.Single.InstanceID)
    End Sub

    <Fact>
    Public Sub Records_ScriptAndUseDefaultEntriesBindWithTheirIDs()
        Dim source As New TestApp
        source.Typed.Text.SetValueAsScript("Return 1", ValueLevel.Device, Device, String.Empty)
        source.Typed.Flag.SetValueAsUseRoot(ValueLevel.Device, Device, String.Empty)
        Dim records = source.GetMetaStoreNodeInstancesFromSettingsObject.Result.Instances

        Dim target As New TestApp
        target.BindMetaStoreNodeInstances(records, True)
        Assert.Empty(target.GetChangeSet(target.GetMetaStoreNodeInstancesFromSettingsObject.Result.Instances))
        Dim script = target.Typed.Text.ValueAtLevel(ValueLevel.Device, Device, String.Empty)
        Assert.Equal("Return 1", script.ScriptText)
        Assert.Equal(records.Single(Function(r) r.ValueKind = "S").InstanceID, script.NodeInstanceID)
        ' a record's kind code read back as the kind
        Assert.Equal(ValueKind.Script, records.Single(Function(r) r.ValueKind = "S").ValueKind.AsEnumFromValue(Of ValueKind))
        Dim useRoot = target.Typed.Flag.ValueAtLevel(ValueLevel.Device, Device, String.Empty)
        Assert.Equal(ValueKind.UseRoot, useRoot.Kind)
        Assert.Equal(records.Single(Function(r) r.ValueKind = "D").InstanceID, useRoot.NodeInstanceID)
    End Sub

    <Fact>
    Public Sub Rebind_OntoAValueOrNowhere()
        Dim app As New TestApp
        Dim records = app.GetMetaStoreNodeInstancesFromSettingsObject.Result.Instances
        app.BindMetaStoreNodeInstances(records)
        Dim countNode = records.Single(Function(r) r.SPApplicationMetaStoreNodeID = app.Typed.Count.InstanceID)
        Dim record As New MetaStoreNodeInstance With {.InstanceID = Guid.NewGuid, .InstanceType = "V", .LevelType = "A",
            .LevelSpecifier = SettingsTests.Context.AppInfo.InstanceID.ToString, .ValueKind = "V", .SerializedValue = "9",
            .ParentSPApplicationMetaStoreNodeInstanceID = countNode.InstanceID}

        Assert.True(app.RebindInstance(record, False).Result)
        Assert.Equal(9, app.Typed.Count.Value)
        record.ParentSPApplicationMetaStoreNodeInstanceID = records.First.InstanceID
        Assert.Equal("Target of settings rebind is not a value", app.RebindInstance(record, False).StatusDetail)
        record.ParentSPApplicationMetaStoreNodeInstanceID = Guid.NewGuid
        Assert.Equal("Setting not found", app.RebindInstance(record, False).StatusDetail)
    End Sub

    <Fact>
    Public Sub Rebind_StoredScriptAndUseDefaultRecordsAreNoChanges()
        Dim source As New TestApp
        source.Typed.Text.SetValueAsScript("Return 1", ValueLevel.Device, Device, String.Empty)
        source.Typed.Flag.SetValueAsUseRoot(ValueLevel.Device, Device, String.Empty)
        Dim records = source.GetMetaStoreNodeInstancesFromSettingsObject.Result.Instances
        Dim later = records.Where(Function(r) r.ValueKind = "S" OrElse r.ValueKind = "D").ToList

        Dim target As New TestApp
        target.BindMetaStoreNodeInstances(records.Except(later).ToList, True)
        For Each record In later
            Assert.True(target.RebindInstance(record, True).Result)
        Next
        Assert.Empty(target.GetChangeSet(target.GetMetaStoreNodeInstancesFromSettingsObject.Result.Instances))
    End Sub

End Class
