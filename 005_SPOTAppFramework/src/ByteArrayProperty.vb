''' <summary>
''' Defines a metastore property whose element is a ByteArrayInfo, a byte array paired with an
''' origin string, edited through a custom editor. Every constructor runs Init, which sets only a
''' one-way converter for showing the value as a short summary.
''' </summary>
Public Class ByteArrayProperty
  Inherits MetaStoreProperty(Of ByteArrayInfo)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{BEFF305A-C1C1-4C89-865F-9EA2514C2DC6}"), "Byte Array Property", HasValues.HasValues, True, "", ValueEditMode.UseCustomEditor)
  Public Overrides ReadOnly Property NodeType As MetaStoreNodeType = NodeTypeInfo

  Public Sub New()
    MyBase.New
    Init()
  End Sub

  Public Sub New(ByVal bytes() As Byte, origin As String, Optional ByVal caption As String = "", Optional isRequired As Boolean = False)
    ' The raw bytes and origin are wrapped in a new ByteArrayInfo, which becomes the root value.
    MyBase.New(New ByteArrayInfo() With {.Bytes = bytes, .Origin = origin}, caption, Nothing, "", PropertyTarget.All, isRequired)
    Init()
  End Sub


  Public Sub New(ByVal defaultValue As ByteArrayInfo, Optional ByVal caption As String = "", Optional isRequired As Boolean = False)
    MyBase.New(defaultValue, caption, Nothing, "", PropertyTarget.All, isRequired)
    Init()
  End Sub

  Private Sub Init()
    Me.ElementToDisplayConverter = Function(v As ByteArrayInfo)
                                     ' The null-conditional means an absent ByteArrayInfo and one
                                     ' with no Bytes both show "(Empty)". For example, 3 bytes
                                     ' with origin "logo.png" show "<Binary> logo.png (Size=3)".
                                     If v?.Bytes Is Nothing Then Return "(Empty)"
                                     Return $"<Binary> {v.Origin} (Size={v.Bytes.Length})"
                                   End Function
    ' Display text cannot be turned back into bytes here.
    Me.DisplayToElementConverter = Nothing
  End Sub


End Class
Public Class ByteArrayInfo
  Inherits CrossAppDomainObject

  Public Property Bytes As Byte()
  Public Property Origin As String
End Class
