Imports System.Reflection
Imports System.Threading.Tasks
Imports SPOT.AppFramework
Imports Xunit

Public Class AppTests

    Private Class TestLog
        Implements ILog
        Public Sub Info(message As String) Implements ILog.Info
        End Sub
        Public Sub [Error](message As String) Implements ILog.Error
        End Sub
    End Class

    ''' <summary>
    ''' The device side of GetAppAsync: fixed facts and a start-up result chosen by the test.
    ''' </summary>
    Private Class TestPlatformHandler
        Implements IAppPlatformHandler

        Public Scaling As ImageScalingFactor = ImageScalingFactor.MED
        Public StartResult As New OperationResult(Of Boolean) With {.Status = ResultStatus.Success, .Result = True}
        Public ReadOnly Log As New TestLog

        Public Function GetLogger() As ILog Implements IAppPlatformHandler.GetLogger
            Return Log
        End Function
        Public Function GetAlerter() As IUIAlertWindow Implements IAppPlatformHandler.GetAlerter
            Return Nothing
        End Function
        Public Function GetSQLiteDBConnectionProvider() As ISQLiteConnectionProvider Implements IAppPlatformHandler.GetSQLiteDBConnectionProvider
            Return Nothing
        End Function
        Public Function GetHTTPWebRequestFactory() As IHttpWebRequestFactory Implements IAppPlatformHandler.GetHTTPWebRequestFactory
            Return Nothing
        End Function
        Public Function GetUserAgent() As String Implements IAppPlatformHandler.GetUserAgent
            Return "TestAgent/1.0"
        End Function
        Public Function GetOSDescription() As String Implements IAppPlatformHandler.GetOSDescription
            Return "TestOS 1"
        End Function
        Public Function GetLanguageCode() As String Implements IAppPlatformHandler.GetLanguageCode
            Return "en"
        End Function
        Public Function GetCountryCode() As String Implements IAppPlatformHandler.GetCountryCode
            Return "US"
        End Function
        Public Function GetImageScalingFactor() As ImageScalingFactor Implements IAppPlatformHandler.GetImageScalingFactor
            Return Scaling
        End Function
        Public Function InitializeAppOnPlatformAsync() As Task(Of OperationResult(Of Boolean)) Implements IAppPlatformHandler.InitializeAppOnPlatformAsync
            Return Task.FromResult(StartResult)
        End Function
    End Class

    Public Class TestApp
        Inherits App
        Public AppHookCalled As Boolean
        Public Overrides Function InitializeAppAsync() As Task(Of OperationResult(Of Boolean))
            AppHookCalled = True
            Return MyBase.InitializeAppAsync()
        End Function
    End Class

    Private Shared Async Function StartAsync(Optional handler As TestPlatformHandler = Nothing) As Task(Of TestApp)
        Dim r = Await App.GetAppAsync(Of TestApp)(If(handler, New TestPlatformHandler))
        Assert.Equal(ResultStatus.Success, r.Status)
        Return r.Result
    End Function

    <Fact>
    Public Async Function GetAppAsync_StartsAppOnPlatform_WithSettingsAndBuildInfo() As Task
        Dim handler As New TestPlatformHandler
        Dim r = Await App.GetAppAsync(Of TestApp)(handler)

        Assert.Equal(ResultStatus.Success, r.Status)
        Dim a = r.Result
        Assert.True(a.AppHookCalled)
        Assert.Same(handler, a.PlatformHandler)
        Assert.Same(handler.Log, a.Logger)
        Assert.Equal("TestAgent/1.0", a.UserAgent)
        Assert.Equal("TestOS 1", a.OSDescription)
        Assert.Equal("US", a.CountryCode)
        ' the language as ValueTagTypes lists it
        Assert.Contains(a.Context.ValueTags("LANG"), a.ValueTagTypes("LANG"))
        ' Build info comes from the embedded buildinfo.json and points at this machine.
        Assert.StartsWith("http://127.0.0.1:", a.BuildInfo.APIURL)
        Assert.Equal(a.BuildInfo.AppInstanceID, a.Context.AppInstance.InstanceID)
        Assert.Equal(a.InstanceID, a.Context.AppInstance.AppID)
        Assert.Equal(1, a.Version.Major)
        Assert.NotEmpty(a.ImageBytes)
        ' Settings are initialised, embedded resources included.
        Dim s = DirectCast(a.Settings, AppSettings)
        Assert.Equal("Login", s.Views.Login.ViewTitle.Value)
        Assert.Contains("Locker Drop-Off Help", s.Views.LockerDropOff.HelpContentBody.Value)
        Assert.Contains("<html>", s.Views.Signup.TermsAndConditionsContentBody.Value)
        Assert.NotEmpty(s.AppStoreSettings.AppIcons.Icon_29_29.Value.ImageBytes)
        ' An image is the resource of its own name, not the help page whose name begins with it.
        Assert.Equal("PNG", Text.Encoding.ASCII.GetString(s.Views.Menu.LockerDropOffIcon.Value.ImageBytes, 1, 3))
    End Function

    <Theory>
    <InlineData(ImageScalingFactor.SMALL, "1")>
    <InlineData(ImageScalingFactor.Medium, "2")>
    <InlineData(ImageScalingFactor.LARGE, "3")>
    <InlineData(7, "2")>
    Public Async Function GetAppAsync_TagsTheDensityThePlatformReports(scaling As ImageScalingFactor, dpi As String) As Task
        Dim a = Await StartAsync(New TestPlatformHandler With {.Scaling = scaling})
        Assert.Equal(dpi, a.Context.ValueTags("DPI"))
    End Function

    <Fact>
    Public Async Function GetAppAsync_PassesBackAFailedPlatformStart() As Task
        Dim failure As New InvalidOperationException("no device")
        Dim handler As New TestPlatformHandler With {
            .StartResult = New OperationResult(Of Boolean) With {.Status = ResultStatus.Failed, .StatusDetail = "start failed", .Exception = failure}
        }

        Dim r = Await App.GetAppAsync(Of TestApp)(handler)

        Assert.Equal(ResultStatus.Failed, r.Status)
        Assert.Equal("start failed", r.StatusDetail)
        Assert.Same(failure, r.Exception)
        Assert.Null(r.Result)
    End Function

    <Fact>
    Public Async Function EverySettingInTheTreeReadsItsDefault() As Task
        Dim a = Await StartAsync()
        Dim failures As New List(Of String)
        Dim count = ReadAll(a.Settings, "Settings", failures)

        Assert.Empty(failures)
        Assert.True(count > 1000, $"only {count} settings read")
    End Function

    ''' <summary>
    ''' Follows every public MetaStoreNode property below node and reads Value on each leaf.
    ''' </summary>
    Private Shared Function ReadAll(node As MetaStoreNode, path As String, failures As List(Of String)) As Integer
        Dim count = 0
        For Each p In node.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            If p.GetIndexParameters().Length > 0 OrElse Not GetType(MetaStoreNode).IsAssignableFrom(p.PropertyType) OrElse p.Name = "Parent" OrElse p.Name = "Root" Then Continue For
            Dim child = DirectCast(p.GetValue(node), MetaStoreNode)
            Dim childPath = path & "." & p.Name
            If child Is Nothing Then
                failures.Add(childPath & ": Nothing")
            ElseIf child.IsContainer Then
                count += ReadAll(child, childPath, failures)
            Else
                Dim valueProperty = child.GetType().GetProperties().FirstOrDefault(Function(v) v.Name = "Value" AndAlso v.GetIndexParameters().Length = 0)
                If valueProperty Is Nothing Then Continue For
                Try
                    valueProperty.GetValue(child)
                    count += 1
                Catch ex As TargetInvocationException
                    failures.Add(childPath & ": " & ex.InnerException.Message)
                End Try
            End If
        Next
        Return count
    End Function

    <Fact>
    Public Async Function InitializeSettings_AppliesInstanceOverride_ResetSettingsRestoresDefault() As Task
        Dim a = Await StartAsync()
        ' Views.Login.ViewTitle, addressed by its node ID as the franchise cache does.
        Dim viewTitleID = Guid.Parse("E644C565-3A30-4767-8CC0-985B6E000987")
        Dim instanceOverride As New MetaStoreNodeInstance With {
            .InstanceID = Guid.NewGuid, .InstanceType = "V", .SPApplicationMetaStoreNodeID = viewTitleID,
            .LevelType = "I", .ValueKind = "V", .SerializedValue = "Sign In"}
        ' General.PrimaryColor, from which the menu and store hours caption colours are derived.
        Dim colorOverride As New MetaStoreNodeInstance With {
            .InstanceID = Guid.NewGuid, .InstanceType = "V", .SPApplicationMetaStoreNodeID = Guid.Parse("36F836B5-F3FA-44E9-A9A7-7DE1382DFCFC"),
            .LevelType = "I", .ValueKind = "V", .SerializedValue = "-65536"}
        ' Only level "I" entries are rebound.
        Dim rootOverride As New MetaStoreNodeInstance With {
            .InstanceID = Guid.NewGuid, .InstanceType = "V", .SPApplicationMetaStoreNodeID = Guid.Parse("FC9AF980-6B6A-4C8F-AD61-95E2261C4B3C"),
            .LevelType = "R", .ValueKind = "V", .SerializedValue = "HELLO"}

        a.ResetSettings()
        a.InitializeSettings(New List(Of MetaStoreNodeInstance) From {instanceOverride, colorOverride, rootOverride})

        Dim s = DirectCast(a.Settings, AppSettings)
        Assert.Equal("Sign In", s.Views.Login.ViewTitle.Value)
        Assert.Equal("WELCOME BACK", s.Views.Login.WelcomeCaption.Value)
        Assert.Equal(-65536, s.Views.General.PrimaryColor.Value)
        Assert.Equal(-65536, s.Views.Menu.MenuCaptionColor.Value)
        Assert.Equal(-65536, s.Views.Stores.StoreHoursCaptionColor.Value)
        Assert.Equal(a.Context.AppInstance.InstanceID.ToString, instanceOverride.LevelSpecifier)

        a.ResetSettings()
        a.InitializeSettings()

        s = DirectCast(a.Settings, AppSettings)
        Assert.Equal("Login", s.Views.Login.ViewTitle.Value)
        Assert.Equal(s.Views.General.PrimaryColor.Value, s.Views.Menu.MenuCaptionColor.Value)
        Assert.NotEqual(-65536, s.Views.Menu.MenuCaptionColor.Value)
    End Function

    <Fact>
    Public Async Function SettingsRead_InstanceValueOverAppValueOverRoot() As Task
        Dim a = Await StartAsync()
        Dim flag = DirectCast(a.Settings, AppSettings).Views.Signup.HideRouteServiceField
        Dim rootValue = flag.Value

        ' The app core writes app-level values under the app's ID and device values under the instance ID.
        flag.SetValue(ValueLevel.Application, a.Context.AppInstance.AppID.ToString, Not rootValue, String.Empty)
        Assert.Equal(Not rootValue, flag.Value)

        flag.SetValue(ValueLevel.Device, a.Context.AppInstance.InstanceID.ToString, rootValue, String.Empty)
        Assert.Equal(rootValue, flag.Value)
    End Function

    <Fact>
    Public Async Function ValueWithResolvedTokens_FillsCompanyName_FallingBackToAppTitle() As Task
        Dim a = Await StartAsync()
        Dim s = DirectCast(a.Settings, AppSettings)
        Dim caption = s.Views.Login.WelcomeCaption
        caption.SetValue(ValueLevel.Root, String.Empty, "Welcome to {{companyName}}!", String.Empty)

        s.AppStoreSettings.AppTitle.SetValue(ValueLevel.Root, String.Empty, "Fresh Press", String.Empty)
        Assert.Equal("Welcome to Fresh Press!", caption.ValueWithResolvedTokens())

        s.Views.General.CompanyName.SetValue(ValueLevel.Root, String.Empty, "Acme Cleaners", String.Empty)
        Assert.Equal("Welcome to Acme Cleaners!", caption.ValueWithResolvedTokens())
    End Function

End Class
