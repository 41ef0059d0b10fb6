Imports System.Runtime.CompilerServices
Imports System.Text
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework

Public Module Extensions

    ' Using a StringComparison parameter and behavior similar to the
    ' String.Replace method.
    <Extension()>
    Function Replace(ByVal target As String, ByVal oldValue As String, ByVal newValue As String, ByVal comparisonType As StringComparison) As String
        ' Unlike String.Replace, a Nothing target never reaches IndexOf and the result is never
        ' Nothing; an empty oldValue returns target unchanged instead of throwing.
        If String.IsNullOrEmpty(target) Then
            ' Original string is empty or null. Return empty string.
            Return String.Empty
        ElseIf String.IsNullOrEmpty(oldValue) Then
            ' String being searched for is null or empty. No changes mean original string.
            Return target
        End If
        ' Holds the new string with replacements.
        Dim newString As New StringBuilder
        ' startPos marks the first character not yet copied; each pass either advances it past a
        ' match or exits.
        Dim startPos As Integer = 0
        ' Example: target "aXbx", oldValue "x", OrdinalIgnoreCase: matches at 1 and 3, giving "a"
        ' + newValue + "b" + newValue.
        Do
            ' Get the next match.
            Dim foundPos As Integer = target.IndexOf(oldValue, startPos, comparisonType)
            ' If there are no more matches, append the last of the string and exit.
            If foundPos < 0 Then
                ' When the last match ends the string, startPos equals Length and this appends
                ' nothing.
                newString.Append(target, startPos, (target.Length) - startPos)
                Exit Do
                ' We found a match so just append the portion of the string up
                ' to but not including the match plus the replacing string.
            Else
                newString.Append(target, startPos, foundPos - startPos)
                ' A Nothing newValue appends nothing, so matches are deleted.
                newString.Append(newValue)
                startPos = foundPos + oldValue.Length
                ' Important! Don't start searching at the beginning of the replacement text.
                ' Otherwise, you get an infinite loop if the newValue contains the oldValue.
            End If
        Loop
        ' Return the new string.
        Return newString.ToString()
    End Function

    <Extension()>
    Function FirstNonEmpty(ByVal target As IEnumerable(Of String)) As String
        ' Nothing entries are skipped like empty ones because IsNotEmpty goes through
        ' ValueOrEmpty; a whitespace-only string counts as non-empty. target itself must not be
        ' Nothing.
        For Each t In target
            If t.IsNotEmpty() Then
                Return t
            End If
        Next
        ' An empty sequence, or one with only Nothing or empty entries, gives String.Empty, never
        ' Nothing.
        Return String.Empty
    End Function


    <Extension()>
    Function ValueOrEmpty(ByVal target As String) As String
        ' Maps Nothing to String.Empty; any other string, including whitespace, comes back
        ' unchanged.
        If String.IsNullOrEmpty(target) Then
            Return String.Empty
        Else
            Return target
        End If
    End Function

    ''' <summary>
    ''' Friend keeps this helper inside the assembly; FirstNonEmpty depends on it.
    ''' </summary>
    <Extension()>
    Friend Function IsNotEmpty(ByVal target As String) As Boolean
        Return ValueOrEmpty(target) <> String.Empty
    End Function

    ''' <summary>
    ''' Method to get a string and resolve any tokens in it, returns a string.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    <Extension()>
    Function ValueWithResolvedTokens(ByVal target As StringProperty) As String
        ' target.Root must be an AppSettings, or CType throws InvalidCastException; a Nothing Root
        ' passes CType and then fails on Helpers.
        Return (CType(target.Root, AppSettings)).Helpers.ResolveKnownTokens(target.Value)
    End Function

End Module

''' <summary>
''' Structures for deserializing data in JSON returned by the SPOT API
''' </summary>

<PreserveAttribute(AllMembers:=True)>
Public Class SPOTAPISessionModel

    ''' <summary>
    ''' Each serialized property must have a private _ property with the same name for this to work
    ''' </summary>
    Private _IsAuthenticated As Boolean
    ''' <summary>
    ''' A member the JSON omits keeps its default: Nothing for strings, False for Booleans.
    ''' </summary>
    Private _CustomerID As String
    Private _CustomerName As String
    Private _CustomerStoreID As String
    Private _CustomerStoreName As String
    Private _IsAr As Boolean
    Private _IsRoute As Boolean
    Private _PasswordComment As String
    ''' <summary>
    ''' Date is not nullable, so a missing or null expiry is indistinguishable from Date.MinValue.
    ''' </summary>
    Private _PasswordExpires As Date
    Private _ChangePassword As Boolean
    Private _SessionID As String
    Private _UserAgent As String


    ''' <summary>
    ''' Each serialized property, must have a public property defined like the following:
    ''' </summary>
    Public Property IsAuthenticated() As Boolean
        Get
            Return _IsAuthenticated
        End Get
        Set(value As Boolean)
            _IsAuthenticated = value
        End Set
    End Property

    Public Property CustomerID() As String
        Get
            Return _CustomerID
        End Get
        Set(value As String)
            _CustomerID = value
        End Set
    End Property
    Public Property CustomerName() As String
        Get
            Return _CustomerName
        End Get
        Set(value As String)
            _CustomerName = value
        End Set
    End Property
    Public Property CustomerStoreID() As String
        Get
            Return _CustomerStoreID
        End Get
        Set(value As String)
            _CustomerStoreID = value
        End Set
    End Property
    Public Property CustomerStoreName() As String
        Get
            Return _CustomerStoreName
        End Get
        Set(value As String)
            _CustomerStoreName = value
        End Set
    End Property

    Public Property IsAr() As Boolean
        Get
            Return _IsAr
        End Get
        Set(value As Boolean)
            _IsAr = value
        End Set
    End Property

    Public Property IsRoute() As Boolean
        Get
            Return _IsRoute
        End Get
        Set(value As Boolean)
            _IsRoute = value
        End Set
    End Property

    Public Property PasswordComment() As String
        Get
            Return _PasswordComment
        End Get
        Set(value As String)
            _PasswordComment = value
        End Set
    End Property

    Public Property PasswordExpires() As Date
        Get
            Return _PasswordExpires
        End Get
        Set(value As Date)
            _PasswordExpires = value
        End Set
    End Property

    Public Property ChangePassword() As Boolean
        Get
            Return _ChangePassword
        End Get
        Set(value As Boolean)
            _ChangePassword = value
        End Set
    End Property

    Public Property SessionID() As String
        Get
            Return _SessionID
        End Get
        Set(value As String)
            _SessionID = value
        End Set
    End Property

    Public Property UserAgent() As String
        Get
            Return _UserAgent
        End Get
        Set(value As String)
            _UserAgent = value
        End Set
    End Property

End Class
End Namespace
