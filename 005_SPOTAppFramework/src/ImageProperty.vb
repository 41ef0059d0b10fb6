Imports System.Reflection

''' <summary>
''' Image bytes are taken from embedded resources named by ResourceKey. When "DPI" tags are
''' supported, density variants are tagged DPI:1, DPI:2 or DPI:3.
''' </summary>
Public Class ImageProperty
  Inherits MetaStoreProperty(Of ImageInfo)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{E3FCA955-3A22-4728-B180-7D03AD6BADC4}"), "Image Property", HasValues.HasValues, True, "", ValueEditMode.UseCustomEditor)

  ''' <summary>
  ''' Zero means no size was given. Set from constructor arguments or overwritten by a
  ''' RequiredSizeAttribute.
  ''' </summary>
  Private RequiredX As Integer = 0
  Private RequiredY As Integer = 0
  Private ImageValuesLoaded As Boolean = False

  Private _NodeType As MetaStoreNodeType = NodeTypeInfo
  ''' <summary>
  ''' Retrieve static node type information
  ''' </summary>
  Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
    Get
      Return _NodeType
    End Get
  End Property

  ''' <summary>
  ''' Initialize a new instance of an image property
  ''' </summary>
  Public Sub New()
    Me.Init()
  End Sub

  ''' <summary>
  ''' Initialize a new instance of an image property using the specified image resource key
  ''' </summary>
  Public Sub New(resourceKey As String, Optional requiredWidth As Integer = 0, Optional requiredHeight As Integer = 0)
    Me.RequiredX = requiredWidth
    Me.RequiredY = requiredHeight
    ' Only the key is stored here. Resource bytes are read later by InitImage, which needs the
    ' runtime context.
    Me.ResourceKey = resourceKey

    Me.Init()
  End Sub


  ''' <summary>
  ''' Initialize a new instance of an image property using the specified image bytes for imoprint a resource
  ''' </summary>
  ''' <param name="imageBytes">Byte array containing image data to be imported into a new resource</param>
  ''' <param name="requiredWidth">Optional enforced width restriction</param>
  ''' <param name="requiredHeight">Optional enforced height restriction</param>
  Public Sub New(imageBytes() As Byte, Optional requiredWidth As Integer = 0, Optional requiredHeight As Integer = 0)
    Me.RequiredX = requiredWidth
    Me.RequiredY = requiredHeight

    'Set the default root element that resource import is specified to
    If Me.SupportedTagTypes.Contains("DPI") Then
      ' SupportedTagTypes is read before Init. With density tags, the imported bytes become the
      ' DPI:1 root value.
      Me.SetValue(ValueLevel.Root, String.Empty, Me.ImageInfoFromByteArray(imageBytes), "DPI:1")
    Else
      Me.SetValue(ValueLevel.Root, String.Empty, Me.ImageInfoFromByteArray(imageBytes), String.Empty)
    End If

    Me.Init()
  End Sub

  ''' <summary>
  ''' Initialize a new instance of a required-format image property
  ''' </summary>
  Public Sub New(requiredWidth As Integer, requiredHeight As Integer)
    Me.RequiredX = requiredWidth
    Me.RequiredY = requiredHeight

    Me.Init()
  End Sub

  Private Sub Init()
    'Define the ElementToDisplayConverter, which converts the underlying storable ImageInfo into an easily displayable representational string
    Me.ElementToDisplayConverter = Function(v As ImageInfo)
                                     If v Is Nothing Then Return "(Empty)"
                                     ' Dimensions are shown only when both are nonzero. Values
                                     ' built here or in InitImage never set Width or Height, so
                                     ' a 2048-byte image shows as "<Image> (Size=2048)".
                                     If Not (v.Height = 0 OrElse v.Width = 0) Then
                                       Return String.Format("<Image> ({0}x{1}, Size={2})", v.Width, v.Height, v.ImageBytes?.Length)
                                     ElseIf v.ImageBytes IsNot Nothing Then
                                       Return String.Format("<Image> (Size={0})", v.ImageBytes.Length)
                                     End If
                                     Return "(Empty)"
                                   End Function
    ' Images can't be entered as text, so there is no display-to-element path.
    Me.DisplayToElementConverter = Nothing '// Cannot set the image
    ' Resource lookup is deferred to the post-initialization step, which supplies the
    ' application's resource cache.
    Me.InitializePost = AddressOf InitImage
  End Sub

  ''' <summary>
  ''' Width and Height stay 0.
  ''' </summary>
  Private Function ImageInfoFromByteArray(bytes() As Byte) As ImageInfo
    Return New ImageInfo() With {
      .ImageBytes = bytes
    }
  End Function

  ''' <summary>
  ''' Initialize any properties or attributes on this object that can be deduced
  ''' from a data member or property that exports the 'MetaStorePropertyAttribute'.
  ''' This overload retrieves any custom annotations set on the member that describe required size characteristics of the image
  ''' </summary>
  Public Overrides Function InitializeMember(m As MemberInfo) As OperationResult(Of Boolean)
    ' A failed base result is returned unchanged, and the attribute is read only after the base
    ' succeeds.
    Dim result = MyBase.InitializeMember(m)
    If Not result.Result Then Return result

    'Import custom attributes
    Dim reqSize = m.GetCustomAttribute(Of RequiredSizeAttribute)
    ' The attribute replaces constructor sizes entirely, zeros included.
    If reqSize IsNot Nothing Then
      Me.RequiredX = reqSize.Width
      Me.RequiredY = reqSize.Height
    End If

    Return True
  End Function

  ''' <summary>
  ''' Always reports success, even when lookup fails or throws. If no resource is found, the value
  ''' is left as it was.
  ''' </summary>
  Private Function InitImage(c As AppRuntimeContext, r As MetaStoreNode, p As MetaStoreNode) As OperationResult(Of Boolean)
    Try
      'Look for underlying image resources, if the value's ResourceKey property is set.
      If Not String.IsNullOrEmpty(Me.ResourceKey) Then
        '// Read the resource
        Dim resCache = c.App.GetResources
        '// Given resource key path strip and take just the resource item name
        Dim itemKey = Me.ResourceKey.Split("\"c).Last.ToUpper
        ' Only the last backslash segment, upper-cased, is matched. For example, "Images\logo"
        ' gives "LOGO", matched against "<prefix>.LOGO" and then a density ("@2X") or the
        ' extension, so "LOGO_DARK" or "LOGOHELP.HTML" is another item. The match is
        ' case-sensitive.
        Dim isItem As Func(Of KeyValuePair(Of String, String), Boolean) = Function(s) {".", "@"}.Any(Function(x) s.Key.StartsWith(String.Format("{0}.{1}{2}", resCache.ResourcePrefix, itemKey, x)))
        If Not String.IsNullOrEmpty(itemKey) Then
          '// Add an Image element for every resource of the name in the ResourceCacheInfo
          '// If this is the config definition, then add all, regardless of DPI
          If Me.SupportedTagTypes.Contains("DPI") Then
            ' For configuration definitions, every variant is loaded, each under its own DPI
            ' tag.
            If c.ConfigOnly Then
              ' "<prefix>.LOGO@2X..." becomes DPI:2 and "@3X" becomes DPI:3. Any other key of
              ' the item becomes DPI:1.
              For Each entry In resCache.ResourceMap.Where(isItem)
                Dim tagInfo = String.Empty
                If entry.Key.StartsWith(String.Format("{0}.{1}@2X", resCache.ResourcePrefix, itemKey)) Then
                  tagInfo = "DPI:2"
                ElseIf entry.Key.StartsWith(String.Format("{0}.{1}@3X", resCache.ResourcePrefix, itemKey)) Then
                  tagInfo = "DPI:3"
                Else
                  tagInfo = "DPI:1"
                End If
                Me.SetValueFromElement(New ImageInfo() With {.ImageBytes = resCache.ResourceAssembly.ExtractResourceBytes(entry.Value)}, ValueLevel.Root, "", tagInfo)
              Next
            Else
              ' This is the first prefix match in map order, which may itself be an @2X or @3X
              ' variant rather than the base image.
              Dim r3x As KeyValuePair(Of String, String)? = resCache.ResourceMap.FirstOrDefault(isItem)
              Dim entry As KeyValuePair(Of String, String)? = Nothing
              ' Densities other than 2 or 3 skip the variant search and use the first prefix
              ' match.
              If {"2", "3"}.Contains(Me.Context.ValueTags.Item("DPI")) Then
                entry = resCache.ResourceMap.FirstOrDefault(Function(s) s.Key.StartsWith(String.Format("{0}.{1}@{2}X", resCache.ResourcePrefix, itemKey, Me.Context.ValueTags.Item("DPI"))))
              End If
              ' FirstOrDefault on no match yields a pair with a Nothing key. Wrapped in a
              ' nullable it still has a value, so the key is tested instead of HasValue.
              If Not String.IsNullOrEmpty(entry?.Key) Then
                ' At run time, a single untagged root value is loaded, since density has already
                ' been chosen here.
                Me.SetValueFromElement(New ImageInfo() With {.ImageBytes = resCache.ResourceAssembly.ExtractResourceBytes(entry.Value.Value)}, ValueLevel.Root, "", "")
              ElseIf Not String.IsNullOrEmpty(r3x?.Key) Then
                'If we specified x3 but didnt find it, look for an x1
                Me.SetValueFromElement(New ImageInfo() With {.ImageBytes = resCache.ResourceAssembly.ExtractResourceBytes(r3x.Value.Value)}, ValueLevel.Root, "", "")
              End If
            End If
          Else
            ' Without density tags, the first prefix match is used, whatever its density.
            Dim entry As KeyValuePair(Of String, String)? = resCache.ResourceMap.FirstOrDefault(isItem)
            If Not String.IsNullOrEmpty(entry?.Key) Then
              '// Load the image values
              Me.SetValueFromElement(New ImageInfo() With {.ImageBytes = resCache.ResourceAssembly.ExtractResourceBytes(entry.Value.Value)}, ValueLevel.Root, "", "")
            End If
          End If
        End If
      End If

      Return True
    Catch ex As Exception
      ' Any exception still reports success, so initialization continues without the image.
      Return True
    End Try
  End Function

End Class

''' <summary>
''' Convenience class to store a image data and its pixel dimensions
''' </summary>
Public Class ImageInfo
  Inherits CrossAppDomainObject

  ''' <summary>
  ''' Initialize a new instance of ImageInfo
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Stores the width of the image, in pixels
  ''' </summary>
  Public Property Width As Integer

  ''' <summary>
  ''' Stores the height of the image, in pixels
  ''' </summary>
  Public Property Height As Integer

  ''' <summary>
  ''' Arbitrary image file data in binary form
  ''' </summary>
  Public Property ImageBytes() As Byte()
    Get
      Return _ImageBytes
    End Get
    Set(ByVal value As Byte())
      _ImageBytes = value
    End Set
  End Property
  Private _ImageBytes() As Byte

End Class

''' <summary>
''' Indicates that a property or data member is expected to be inherited with specific image size characteristics.
''' </summary>
Public Class RequiredSizeAttribute
  Inherits Attribute

  ''' <summary>
  ''' Stores required width
  ''' </summary>
  Public Property Width As Integer

  ''' <summary>
  ''' Stores required height
  ''' </summary>
  Public Property Height As Integer

  ''' <summary>
  ''' Initialize a new instance of RequiredSizeAttribute
  ''' </summary>
  Public Sub New(width As Integer, height As Integer)
    Me.Width = width
    Me.Height = height
  End Sub

End Class
