Imports SPOT.AppFramework
Imports Xunit

Public Class SettingsTests

    Public Class Inner
        Inherits MetaStoreContainer
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0001}")> Public Property Name As StringProperty
    End Class

    ''' <summary>
    ''' One member of every property kind, none of them created, so Initialize must make each.
    ''' </summary>
    Public Class AllKinds
        Inherits MetaStoreContainer
        Public Sub New()
            InstanceID = Guid.Parse("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0000}")
        End Sub
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0101}"), Ordinal(2)> Public Property Text As StringProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0102}")> Public Property Lines As MultiLineStringProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0103}")> Public Property Key As StringKeyProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0104}")> Public Property Secret As PasswordProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0105}")> Public Property Json As JSONProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0106}")> Public Property Flag As BooleanProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0107}")> Public Property Count As IntegerProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0108}")> Public Property Ratio As DoubleProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0109}")> Public Property Tint As ColorProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0110}")> Public Property Font As FontProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0111}")> Public Property Picture As ImageProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0112}")> Public Property Bytes As ByteArrayProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0113}")> Public Property Account As SPAccountProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0114}")> Public Property Database As SQLConnectionProperty
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0115}")> Public Property Mode As EnumProperty(Of YesNoCancel)
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0116}"), Ordinal(1)> Public Property Child As Inner
        <ID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0117}"), ItemID("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0118}")> Public Property Rows As MetaStoreDictionary(Of Inner)
    End Class

    Public Class NoID
        Inherits MetaStoreContainer
        Public Sub New()
            InstanceID = Guid.NewGuid
        End Sub
        Public Property Text As StringProperty
    End Class

    Public Shared Function Context() As AppRuntimeContext
        Return New AppRuntimeContext With {
            .AppInfo = New AppInfo With {.InstanceID = Guid.Parse("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1AA001}")},
            .AppInstance = New AppInstanceInfo With {.InstanceID = Guid.Parse("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1AA002}"),
                                                     .AppID = Guid.Parse("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1AA001}")}}
    End Function

    <Fact>
    Public Sub Initialize_CreatesEveryPropertyKindInOrdinalOrder()
        Dim s As New AllKinds
        Dim r = s.Initialize(Context, s, Nothing)

        Assert.Equal(ResultStatus.OK, r.Status)
        Assert.True(r.Result)
        Assert.Equal(17, s.ChildNodes.Count)
        For Each n As MetaStoreNode In s.ChildNodes
            Assert.True(n.IsInitialized, n.LexicalKey)
            Assert.Same(s, n.Parent)
        Next
        ' Ordinals first (Child 1, Text 2), then the unordered members by key.
        Assert.Equal({"Child", "Text", "Account", "Bytes"}, s.ChildNodes.Cast(Of MetaStoreNode).Take(4).Select(Function(n) n.LexicalKey))
        Assert.Equal(Guid.Parse("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0107}"), s.Count.InstanceID)
        Assert.Equal("AllKinds.Child.Name", s.Child.Name.Path)
        Assert.True(s.Child.Name.IsInitialized)
        ' Members made without a root value resolve to the element default.
        Assert.Equal(0, s.Count.Value)
        Assert.Null(s.Font.Value)
    End Sub

    <Fact>
    Public Sub Initialize_MemberWithoutID_Fails()
        Dim s As New NoID
        Dim r = s.Initialize(Context, s, Nothing)

        Assert.Equal(ResultStatus.Failed, r.Status)
        Assert.Equal("InstanceID for property with path NoID.Text is missing", r.StatusDetail)
    End Sub

    <Fact>
    Public Sub Dictionary_ItemsTakeTheItemIDAndInitialize()
        Dim s As New AllKinds
        s.Initialize(Context, s, Nothing)
        Dim item = s.Rows.GetOrCreate("first")
        Dim r = s.Rows.InitializeInstance(item)

        Assert.True(r.Result)
        Assert.Equal(Guid.Parse("{3C0F0E61-6F53-4E55-9C1B-0D1E3E1A0118}"), item.InstanceID)
        Assert.True(item.Name.IsInitialized)
        Assert.Equal({"first"}, s.Rows.Keys)
    End Sub

    <Fact>
    Public Sub Value_ResolvesAgentThenWorkstationThenInstanceThenAppThenRoot()
        Dim s As New AllKinds
        Dim c = Context()
        Dim agent = Guid.NewGuid, workstation = Guid.NewGuid
        c.AgentID = agent
        c.AppInstance.SPWorkstationID = workstation
        s.Initialize(c, s, Nothing)
        Dim p = s.Count

        p.SetValue(ValueLevel.Root, String.Empty, 1)
        Assert.Equal(1, p.Value)
        ' The names C# and VB callers use are the same levels.
        p.SetValue(ValueLevel.Application, c.AppInstance.AppID.ToString, 2)
        Assert.Equal(2, p.Value)
        p.SetValue(ValueLevel.Device, c.AppInstance.InstanceID.ToString, 4)
        Assert.Equal(4, p.Value)
        p.SetValue(ValueLevel.SPWorkstation, workstation.ToString, 11)
        Assert.Equal(11, p.Value)
        p.SetValue(ValueLevel.Agent, agent.ToString, 12)
        Assert.Equal(12, p.Value)
        ' Levels the context does not resolve, and other specifiers, are never read.
        p.SetValue(ValueLevel.Host, String.Empty, 7)
        p.SetValue(ValueLevel.Agent, Guid.NewGuid.ToString, 99)
        Assert.Equal(12, p.Value)
        ' Not Set passes to the next level, Use Default to the root.
        p.SetValueAsEmpty(ValueLevel.Agent, agent.ToString, String.Empty)
        Assert.Equal(11, p.Value)
        p.SetValueAsUseRoot(ValueLevel.Agent, agent.ToString, String.Empty)
        Assert.Equal(1, p.Value)
        Assert.Equal("1", p.DisplayValue)

        p.RemoveValue(ValueLevel.Agent, agent.ToString, String.Empty)
        Assert.Equal(11, p.Value)
        c.AppInstance.SPWorkstationID = Nothing
        Assert.Equal(4, p.Value)
        p.RemoveAllNonRootValues()
        Assert.Equal(1, p.Value)
        Assert.Equal(5, p.DeletedValues.Count)
        Assert.Null(p.ValueAtLevel(ValueLevel.AppInstance, c.AppInstance.InstanceID.ToString, String.Empty, False))
    End Sub

    <Fact>
    Public Sub Value_DefaultModelAndDevelopmentNameTheRootEntry()
        Dim s As New AllKinds
        s.Initialize(Context, s, Nothing)
        s.Text.SetValueAsEmpty(ValueLevel.Root, String.Empty, String.Empty)
        Assert.False(s.Text = "#####")

        s.Text.SetValue(ValueLevel.Model, String.Empty, "#####", String.Empty)
        Assert.Equal("#####", s.Text.Value)
        s.Text.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
        Assert.Equal(ValueKind.Empty, s.Text.MetaStoreValue.Kind)
        Assert.Single(s.Text.Values)
    End Sub

    <Fact>
    Public Sub Value_WithoutContext_Throws()
        Dim p As New IntegerProperty(5)
        Assert.Throws(Of NullReferenceException)(Function() p.Value)
        Assert.Equal(5, p.ValueAtLevel(ValueLevel.Root, String.Empty, String.Empty).Value)
    End Sub

    <Fact>
    Public Sub Display_ConvertsEachKind()
        Dim s As New AllKinds
        s.Initialize(Context, s, Nothing)

        s.Tint.SetValue(ValueLevel.Root, String.Empty, &HFF336699)
        Assert.Equal("#FF336699 (255,51,102,153)", s.Tint.DisplayValue)
        Assert.Equal("<Font> (Not Specified)", s.Font.ElementToDisplayConverter.Invoke(Nothing))
        Assert.Equal(String.Empty, s.Database.DisplayValue)
        ' A backslash before r, n or t stays a backslash; a two-line script counts two lines.
        Dim shown = s.Text.ElementToDisplayConverter.Invoke("C:\new" & vbTab)
        Assert.Equal("C:\\new\t", shown)
        Assert.Equal("C:\new" & vbTab, s.Text.DisplayToElementConverter.Invoke(shown, Nothing))
        s.Lines.SetValueAsScript("Dim a = 1" & vbCrLf & "Return a", ValueLevel.Root, String.Empty, String.Empty)
        Assert.Equal("<Script (2 lines)>", s.Lines.DisplayValue)
        s.Count.SetValueFromSerializedString("42", ValueLevel.Root, String.Empty, String.Empty, Nothing, False, True)
        Assert.Equal(42, s.Count.Value)
        Assert.Throws(Of InvalidCastException)(Function() s.Font.DisplayToElementConverter.Invoke("Sans", Nothing))
    End Sub

End Class
