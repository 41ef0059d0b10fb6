''' <summary>
''' Holds a Guid under its own node type, which uses a custom editor; it sets no serializer or
''' converters of its own.
''' </summary>
Public Class SPAccountProperty
  Inherits MetaStoreProperty(Of Guid)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{F028581E-E097-4A4C-B261-E4A134940C81}"), "SPAccount Property", HasValues.HasValues, True, "", ValueEditMode.UseCustomEditor)

  Private _NodeType As MetaStoreNodeType = NodeTypeInfo
  ''' <summary>
  ''' Retrieve static node type information
  ''' </summary>
  Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
    Get
      Return _NodeType
    End Get
  End Property

  Public Sub New()
  End Sub

End Class
