''' <summary>
''' Describes an object's font face and point size
''' </summary>
Public Class FontProperty
  Inherits MetaStoreProperty(Of FontInfo)

  Private Shared NodeTypeInfo As New MetaStoreNodeType("{76513877-7C9E-472B-8D19-E1C3581B3065}", "Font Property", HasValues.HasValues, False, "", ValueEditMode.UseCustomEditor)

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
  ''' Create a new instance of a FontProperty with no root element
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Me.Init()
  End Sub

  ''' <summary>
  ''' Create a new instance of a FontProperty initializing the root-most element 
  ''' with a FontInfo object containing the specifed font face and size
  ''' </summary>
  Public Sub New(rootFontName As String, rootFontSize As Double, Optional caption As String = "", Optional isRequired As Boolean = False)
    ' The root value is built from the name and size. For example, ("Sans", 10.5) displays as
    ' "Sans 10.5pt".
    MyBase.New(New FontInfo(rootFontName, rootFontSize), caption, Nothing, "", PropertyTarget.All, isRequired)
    Me.Init()
  End Sub

  ''' <summary>
  ''' Create a new instance of a FontProperty initializing the root-most element 
  ''' with the specified FontInfo object
  ''' </summary>
  Public Sub New(rootValue As FontInfo, Optional caption As String = "", Optional isRequired As Boolean = False)
    MyBase.New(rootValue, caption, Nothing, "", PropertyTarget.All, isRequired)
    Me.Init()
  End Sub

  ''' <summary>
  ''' Only the element-to-display direction is defined. Nothing shows a placeholder instead of
  ''' throwing. The size is formatted with the current culture, so 10.5 may show as "10,5".
  ''' </summary>
  Private Sub Init()
    'Define the ElementToDisplayConverter, which converts the underlying storable FontInfo into an easily displayable representational string
    Me.ElementToDisplayConverter = Function(v As FontInfo) If(v Is Nothing, "<Font> (Not Specified)", String.Format("{0} {1}pt", v.FontName, v.FontSize))
  End Sub

End Class

''' <summary>
''' Convenience class to store a font name and point size combo
''' </summary>
Public Class FontInfo
  Inherits CrossAppDomainObject

  ''' <summary>
  ''' Initialize a new instance of FontInfo with the specified font name and size
  ''' </summary>
  Public Sub New(name As String, size As Double)
    ' No validation is done: the name may be Nothing and the size may be any Double.
    Me.FontName = name
    Me.FontSize = size
  End Sub

  ''' <summary>
  ''' Initialize a new instance of FontInfo
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Stores font face name
  ''' </summary>
  Public Property FontName As String

  ''' <summary>
  ''' Stores font face size
  ''' </summary>
  Public Property FontSize As Double

End Class
