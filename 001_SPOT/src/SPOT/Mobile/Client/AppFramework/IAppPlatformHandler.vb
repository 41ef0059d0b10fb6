' Declares the services a host platform gives the shared client: logging, alerts, SQLite
' connections, web requests, device and locale strings, an image scale, and an asynchronous
' startup step.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Public Interface IAppPlatformHandler

    Function GetLogger() As ILog
    Function GetAlerter() As IUIAlertWindow
    Function GetSQLiteDBConnectionProvider() As ISQLiteConnectionProvider
    Function GetHTTPWebRequestFactory() As IHttpWebRequestFactory
    Function GetUserAgent() As String
    Function GetOSDescription() As String
    Function GetLanguageCode() As String
    Function GetCountryCode() As String
    Function GetImageScalingFactor() As ImageScalingFactor
    ''' <summary>
    ''' Callers await the task and then read the Boolean wrapped in OperationResult.
    ''' </summary>
    Function InitializeAppOnPlatformAsync() As Task(Of OperationResult(Of Boolean))
End Interface
End Namespace
