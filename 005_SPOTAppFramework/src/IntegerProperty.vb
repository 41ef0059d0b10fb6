''' <summary>
''' Describes an signed integer property
''' </summary>
Public Class IntegerProperty
  Inherits MetaStoreProperty(Of Int32)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{17F8FBF8-17E5-48A7-B04D-FBD40967E078}"), "Integer Property", HasValues.HasValues, True, "", ValueEditMode.UseAppFrameworkEditor)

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
  ''' Initialize a new IntegerProperty with no root value
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Initialize a new IntegerProperty with the specified caption
  ''' </summary>
  Public Sub New(caption As String)
    ' Leaves no root value set. The caption is assigned after the base class's parameterless
    ' construction.
    Me.Caption = caption
  End Sub

  ''' <summary>
  ''' Initialize a new integer property with the specified value
  ''' </summary>
  Public Sub New(rootValue As Integer)
    ' Stored at root level with no tag.
    Me.SetValue(ValueLevel.Root, String.Empty, rootValue, String.Empty)
  End Sub

  ''' <summary>
  ''' Initialize a new integer property with the specified value and caption
  ''' </summary>
  Public Sub New(rootValue As Integer, caption As String)
    Me.Caption = caption
    Me.SetValue(ValueLevel.Root, String.Empty, rootValue, String.Empty)
  End Sub

End Class
