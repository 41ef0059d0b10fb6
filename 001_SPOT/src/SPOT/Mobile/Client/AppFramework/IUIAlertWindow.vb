' Contract for showing toasts, titled messages and error messages, each with an optional untyped
' context; ShowMessage also takes an optional parent.
Namespace SPOT.Mobile.Client.AppFramework
Public Interface IUIAlertWindow
    Sub ShowToast(message As String, Optional context As Object = Nothing)
    Sub ShowMessage(title As String, message As String, Optional context As Object = Nothing, Optional parent As Object = Nothing)
    Sub ShowErrorMessage(message As String, Optional context As Object = Nothing)
End Interface
End Namespace
