''' <summary>
''' Supports metastore value entries as segments of JSON content
''' </summary>
Public Class JSONProperty
  Inherits MetaStoreProperty(Of String)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{B8041B96-558C-45D0-84BC-BB335ED2F88F}"), "JSON Property", HasValues.HasValues, True, "", ValueEditMode.UseCustomEditor)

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
  ''' Initialize a new instance of a JSONProperty
  ''' </summary>
  Public Sub New(Optional defaultValue As String = "", Optional isOptional As Boolean = False)
    ' No converters are set here, so display and edit use the base class defaults. The "<Blank>"
    ' mapping applies only to the parameterless constructor.
    MyBase.New(defaultValue, "", Nothing, "", PropertyTarget.All, isOptional)
  End Sub

  ''' <summary>
  ''' Initialize a new instance of a JSONProperty with custom converters
  ''' </summary>
  Public Sub New()
    ' Empty or Nothing shows as "<Blank>", and editing maps "<Blank>" back to empty. Literal
    ' "<Blank>" text therefore can't be stored through the editor.
    Me.ElementToDisplayConverter = Function(v) If(String.IsNullOrEmpty(v), "<Blank>", v)
    Me.DisplayToElementConverter = Function(v, c) If(v.ValueOrEmpty = "<Blank>", String.Empty, v.ValueOrEmpty)
  End Sub

End Class
