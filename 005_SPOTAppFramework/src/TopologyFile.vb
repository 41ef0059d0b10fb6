Imports System.IO
Imports System.Management
Imports System.Text
Imports System.Security.Cryptography
Imports System.Globalization

''' <summary>
''' Represents the structure of the ESM topology file that stores the
''' deployment information for WM and throughput applications record 
''' revisions. Each time an ESM administrator modifies the topology file, 
''' a new revision is stored. The ESM has mechanisms to limit the gogrowth of 
''' revisions but keep enough to support troubleshooting in the event 
''' a somewhat recent version of ESM needs to be recalled.
''' </summary>
Public Class TopologyFile
    ''' <summary>
    ''' Specifies the next revision number to use.
    ''' </summary>
    ''' <remarks>
    ''' When topology revisions are aged to remove old versions,
    ''' this number indicates the next version in the series of numbers. 
    ''' This number cannot be recomputed - e.g., taking the version from 
    ''' last for the first. Thus, it is important to track this number.
    ''' </remarks>
    Public Property NextRevisionNumber() As Integer = 1

    ''' <summary>
    ''' Specifies the password to encode with the revisions in the file name.
    ''' </summary>
    Public Property Password() As String

    ''' <summary>
    ''' Specifies the set of topology revisions currently visible to 
    ''' administrators.
    ''' </summary>
    Public Property Revisions() As New SortedDictionary(Of Integer, Topology)

    ''' <summary>
    ''' Specifies a cache of icons for apps and app instances. The key 
    ''' is a hash based on the icon image data.
    ''' </summary>
    Public Property AppImageCache() As New Dictionary(Of String, Byte())

    ''' <summary>
    ''' Specifies the maximum number of topology revisions to track.
    ''' </summary>
    Public Property MaxRevisions As Integer = 10

    ''' <summary>
    ''' Gets the current revision or nothing if no revision 
    ''' exists whatsoever.
    ''' </summary>
    ReadOnly Property CurrentRevision() As Topology
        Get
            ' The property is read once so the null check and the lookup use the same dictionary.
            Dim cache = Me.Revisions
            If cache Is Nothing Then Return Nothing
            ' SortedDictionary enumerates by ascending key, so the last value is the highest
            ' revision number; keys 3, 7 and 12 give revision 12. An empty dictionary gives
            ' Nothing.
            Return cache.Values.LastOrDefault
        End Get
    End Property

#Region " Command Methods "

    ''' <summary>
    ''' Cleanup unused, extraneous values in the collections so they don't mess 
    ''' with the file.
    ''' </summary>
    Public Sub CleanupAndValidate()

        ' Keys are gathered first and removed afterwards, because removing from a Dictionary
        ' inside its own For Each throws InvalidOperationException.
        Dim unusedImageCacheKeys As New List(Of String)
        If Me.AppImageCache IsNot Nothing Then
            For Each v In Me.AppImageCache
                Dim used As Boolean = False
                ' Revisions and each revision's Apps must not be Nothing here; only AppImageCache
                ' is checked.
                For Each rev In Me.Revisions.Values
                    ' A key stays if any app in any kept revision points at it. Empty keys never
                    ' count as a use.
                    If rev.Apps.Values.Any(Function(x) (Not String.IsNullOrEmpty(x.ImageCacheKey)) AndAlso
                                           (x.ImageCacheKey = v.Key)) Then used = True : Exit For
                Next
                ' With no revisions at all, every cached image is dropped.
                If Not used Then unusedImageCacheKeys.Add(v.Key)
            Next
            For Each k In unusedImageCacheKeys
                Me.AppImageCache.Remove(k)
            Next
        End If
    End Sub

    Public Function CacheImageAndReturnKey(imageBytes As Byte()) As String
        ' Null or empty input caches nothing and returns String.Empty, which never counts as a use
        ' during cleanup.
        If (imageBytes IsNot Nothing) AndAlso (imageBytes.Length > 0) Then
            Dim imageKey = GetImageHash(imageBytes)
            If AppImageCache Is Nothing Then AppImageCache = New Dictionary(Of String, Byte())
            ' Identical bytes hash to the same key, so caching the same image twice keeps one
            ' entry. The array itself is stored, so changing it later alters the cached bytes
            ' without changing their key.
            AppImageCache(imageKey) = imageBytes
            Return imageKey
        Else
            Return String.Empty
        End If
    End Function
    Private Function GetImageHash(value As Byte()) As String

        ' SHA-1 gives 20 bytes, so every key is 40 hex characters.
        Dim sha1Hash() As Byte = System.Security.Cryptography.SHA1.Create.ComputeHash(value)
        Dim sBuilder As New StringBuilder()
        For i = 0 To sha1Hash.Length - 1
            ' "x2" pads each byte to two lower-case digits, so 10 becomes "0a" and keys keep a
            ' fixed length. The invariant culture keeps keys independent of the thread culture.
            sBuilder.Append(sha1Hash(i).ToString("x2", CultureInfo.InvariantCulture))
        Next

        Return sBuilder.ToString()

    End Function

#End Region


End Class
