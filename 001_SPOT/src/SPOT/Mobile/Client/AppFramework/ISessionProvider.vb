' Holds an image-scale enum, a factory that builds an HttpWebRequest from a URL, and a session
' contract. The session calls produce a session model from a login and password or from an
' authorization provider and token, or fetch one with an optional forced refresh, and they can
' clear the session and stored credentials.
Namespace SPOT.Mobile.Client.AppFramework
''' <summary>
''' Because the aliases share values, SMALL equals Low (0), and converting 0 back to a name may give
''' either of the two.
''' </summary>
Public Enum ImageScalingFactor
    Low = 0
    Medium = 1
    High = 2
    ' The platform handlers name the same three values SMALL, MED and LARGE.
    SMALL = Low
    MED = Medium
    LARGE = High
End Enum

Public Interface IHttpWebRequestFactory
    Function Create(url As String) As System.Net.HttpWebRequest
End Interface

Public Interface ISessionProvider
    Sub ClearSessionAndCredentials()
    Function GetSessionWithCredentials(login As String, password As String, osDescription As String) As Task(Of SPOTAPISessionModel)
    Function GetSessionWithAuthorization(authProvider As String, authToken As String, osDescription As String) As Task(Of SPOTAPISessionModel)
    Function GetSession(osDescription As String, Optional forceNew As Boolean = False) As Task(Of SPOTAPISessionModel)
End Interface

End Namespace
