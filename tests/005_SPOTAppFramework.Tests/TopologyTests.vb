Imports Newtonsoft.Json
Imports SPOT.AppFramework
Imports Xunit

Public Class TopologyTests

    Private Shared ReadOnly AppID As Guid = Guid.Parse("{5A1D7C1E-2B4F-4C60-8F43-0D6C3B9A0001}")

    Private Shared Function Method(days As String) As AppMethodInfo
        Return New AppMethodInfo With {
            .Name = "Purge", .DisplayName = "Purge",
            .Parameters = New List(Of AppMethodParameterInfo) From {
                New AppMethodParameterInfo With {.Name = "days", .DisplayName = "Days", .ParameterType = "Integer",
                    .Values = New List(Of MetaStorePersistedValue) From {
                        New MetaStorePersistedValue With {.Level = ValueLevel.Root, .Kind = ValueKind.SpecifiedValue, .DisplayValue = days}}}}}
    End Function

    ''' <summary>
    ''' Hosts web01 and old, one app with one component, one job whose action calls Purge.
    ''' </summary>
    Private Shared Function Build(port As Integer, days As String) As Topology
        Dim t As New Topology With {.SMTPServer = "mail", .AlertEMailAddress = "ops@example.invalid"}
        t.Hosts.Add("web01", New HostInfo With {.ID = Guid.NewGuid, .Name = "web01", .ListenerPort = port})
        Dim app As New AppInfo With {.InstanceID = AppID, .Name = "Mobile", .LexicalKey = "MDCM"}
        app.Components.Add("IOS", New AppComponentInfo With {.AppID = AppID, .Name = "iOS", .ComponentType = AppComponentType.PLATFORM_APP})
        t.Apps.Add("MDCM", app)
        Dim job As New JobInfo With {.Name = "purge", .AppID = AppID, .StartDate = #2024-01-02 03:04:05#}
        Dim action As New JobActionInfo With {.AppID = AppID, .Version = New Version("1.0.0.0"), .AppMethodInfo = Method(days)}
        job.Actions.Add("1.0.0.0", action)
        t.Jobs.Add("purge", job)
        Return t
    End Function

    <Fact>
    Public Sub GenerateChangeTree_ReportsAddedChangedAndRemovedInstances()
        Dim previous = Build(8080, "7")
        previous.Hosts.Add("old", New HostInfo With {.ID = Guid.NewGuid, .Name = "old"})
        Dim current = Build(9090, "30")
        current.Hosts.Add("new", New HostInfo With {.ID = Guid.NewGuid, .Name = "new", .MachineName = "box"})

        current.GenerateChangeTree(previous)
        Dim text = current.ChangeTree.AsDetailIndentedText.Replace(vbCr, "")

        ' The added host brings its seven members as additions.
        Assert.Equal("8 additions, 2 changes, 1 removal", current.ChangeTree.AsSummaryText)
        Assert.Contains("  Hosts" & vbLf & "    +new" & vbLf & "      +Abbreviation" & vbLf & "      +MachineName='box'" & vbLf, text)
        Assert.Contains("    -old" & vbLf, text)
        Assert.Contains("    web01" & vbLf & "      ListenerPort ='9090' (was '8080')" & vbLf, text)
        ' The job's action is compared down to its method's parameter values.
        Assert.Contains("Jobs" & vbLf & "    purge" & vbLf & "      Versions" & vbLf & "        1.0.0.0" & vbLf & "          Action" & vbLf & "            Parameters" & vbLf & "              days" & vbLf & "                Values ='30' (was '7')", text)
        Assert.DoesNotContain("Apps", text)

        ' A version pinned on a renamed deployment group, and an instance default beside a value.
        Dim group = Guid.NewGuid
        previous.DeploymentGroups.Add("blue", New DeploymentGroupInfo With {.InstanceID = group, .Name = "Blue"})
        current.DeploymentGroups.Add("blue", New DeploymentGroupInfo With {.InstanceID = group, .Name = "Green"})
        previous.Apps("MDCM").DeploymentGroupDefaultVersions.Add(group, "1.0")
        current.Apps("MDCM").DeploymentGroupDefaultVersions.Add(group, "1.0")
        current.Jobs("purge").Actions("1.0.0.0").AppMethodInfo.Parameters(0).Values.Add(
            New MetaStorePersistedValue With {.Level = ValueLevel.AppInstance, .LevelSpecifier = "*", .Kind = ValueKind.SpecifiedValue, .DisplayValue = "14"})
        current.GenerateChangeTree(previous)
        text = current.ChangeTree.AsDetailIndentedText.Replace(vbCr, "")
        Assert.Contains("      Version Assignments" & vbLf & "        +Green='1.0'" & vbLf & "        -Blue='1.0'" & vbLf, text)
        Assert.Contains("Values ='30 | <AppInstance Default>=14' (was '7')", text)
    End Sub

    <Fact>
    Public Sub GenerateChangeTree_SameTopology_HasNoChangesButKeepsWarnings()
        Dim current = Build(8080, "7")
        Dim previous = JsonConvert.DeserializeObject(Of Topology)(JsonConvert.SerializeObject(current))

        current.GenerateChangeTree(previous)
        Assert.Equal("(No changes)", current.ChangeTree.AsSummaryText)
        Assert.Equal(String.Empty, current.ChangeTree.AsDetailIndentedText)

        ' Warnings read the current topology even when nothing else changed.
        current.SMTPServer = Nothing
        previous.SMTPServer = Nothing
        current.GenerateChangeTree(previous)
        Assert.Equal("1 warning", current.ChangeTree.AsSummaryText)
        Assert.Contains("[WARNING] The alert SMTP server is missing. Alerts will not be sent.", current.ChangeTree.AsDetailIndentedText)
    End Sub

    <Fact>
    Public Sub ChangeTree_ComponentWithoutHostsAndJobWithoutSchedule_AreErrors()
        Dim previous = Build(8080, "7")
        Dim current = Build(8080, "7")
        current.Apps("MDCM").Components.Add("FW", New AppComponentInfo With {.AppID = AppID, .Name = "Framework", .ComponentType = AppComponentType.AppFramework})
        ' A job without a start date has no valid schedule on either side.
        current.Jobs("purge").StartDate = Nothing
        previous.Jobs("purge").StartDate = Nothing

        current.GenerateChangeTree(previous)
        Dim text = current.ChangeTree.AsDetailIndentedText

        Assert.Contains("[ERROR] No hosts are assigned to this app component. The component cannot run.", text)
        Assert.Contains("+FW", text)
        Assert.Single(text.Split(vbLf).Where(Function(l) l.Contains("[ERROR] <Start Date Missing>")))
    End Sub

    <Fact>
    Public Sub Version_ParsesComparesAndMatchesWildcards()
        Dim v As New Version("1.2.3.4-beta")
        Assert.Equal({1, 2, 3, 4}, {v.Major.Value, v.Minor.Value, v.Build.Value, v.Revision.Value})
        Assert.Equal("beta", v.SpecialVersion)
        Assert.Equal("1.2.3.4-beta", v.ToString)
        Assert.Equal("1.*", New Version("1.*.5").ToString)

        ' An earlier part decides, whatever the later parts hold.
        Assert.True(New Version("1.2.3.4") < New Version("1.3.0.0"))
        Assert.False(New Version("1.3.0.0") < New Version("1.2.9.9"))
        Assert.True(New Version("2.0.0.0") > New Version("1.9.9.9"))
        Assert.False(New Version("1.2.3.4") > "1.2.3.5")
        Assert.True(New Version("1.2.3.4") <= "1.2.3.4")
        Assert.True(New Version("1.2.3.4") >= New Version(1, 2, 3, 3))
        ' A wildcard part ranks above every number and matches it for equality.
        Assert.True(New Version("1.5.0.0") < New Version("1.*"))
        Assert.True(New Version("1.2.3.4") = "1.*")
        Assert.True(New Version("1.2.3.4") <> "1.3")
        Assert.True(CType(New Version("1.2"), IEquatable(Of Version)).Equals(New Version("1.2.7.0")))
        Assert.False(CType(New Version("1.2"), IEquatable(Of String)).Equals("2.2"))
        ' Strict comparisons of equal versions are false, and the blank version prints "*", which parses back.
        Assert.False(New Version("1.2.3.4") < New Version("1.2.3.4"))
        Assert.False(New Version("1.2.3.4") > "1.2.3.4")
        Assert.Equal("*", New Version(New Version().ToString).ToString)
        Dim none As Version = Nothing
        Assert.True(none = none)
        Assert.False(v = none)
    End Sub

    <Fact>
    Public Sub Version_Malformed_Throws()
        Dim ex = Assert.Throws(Of ArgumentOutOfRangeException)(Function() New Version("1.x"))
        Assert.IsType(Of FormatException)(ex.InnerException)
    End Sub

    <Fact>
    Public Sub Json_InfoClassesRoundTrip()
        Dim job = Build(8080, "7").Jobs("purge")
        Dim copy = job.Actions("1.0.0.0").Clone

        Assert.Equal("Purge(Days As Integer)", copy.AppMethodInfo.DisplayString)
        Assert.Equal("7", copy.AppMethodInfo.Parameters(0).Values(0).DisplayValue)
        Assert.True(copy.Version = "1.0.0.0")
        Assert.Equal("Purge(Days As Integer)", job.Clone.AsActionSummary(Nothing))

        Dim inst = New AppInstanceInfo With {.Key = "k", .CurrentVersion = New Version("2.1")}.Clone
        Assert.Equal("2.1.*", inst.CurrentVersion.ToString)
    End Sub

    <Fact>
    Public Sub JobSchedule_RepeatWithoutUnit_IsAnError()
        Dim job As New JobInfo With {.StartDate = #2024-01-02 03:04:05#, .RepeatEnabled = True, .RepeatInterval = 2,
                                     .RepeatUnit = JobRepeatUnit.None}
        Assert.Equal("Repeat Is enabled but no repeat unit Is selected", job.AsScheduleSummary(Nothing).ErrorText)
        job.RepeatUnit = JobRepeatUnit.Hours
        Assert.Equal("At 03:04:05 on 2024-01-02, repeat every 2 hours indefinitely", job.AsScheduleSummary(Nothing).Summary)
    End Sub

End Class
