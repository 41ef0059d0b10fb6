' Minimal logging contract with separate informational and error calls.
Namespace SPOT.Mobile.Client.AppFramework
Public Interface ILog
    Sub Info(ByVal message As String)
    ''' <summary>
    ''' The brackets are required because Error is a Visual Basic keyword.
    ''' </summary>
    Sub [Error](ByVal message As String)

End Interface
End Namespace
