''' <summary>
''' Supports metastore value elements containing passwords
''' </summary>
Public Class PasswordProperty
  Inherits MetaStoreProperty(Of String)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{E62E8C4F-C638-4882-9599-4770BBFAE14D}"), "Password Property", HasValues.HasValues, True, "", ValueEditMode.UseAppFrameworkEditor)

  ''' <summary>
  ''' Overridden so each instance holds its own pair, and both constructors assign pass-through
  ''' functions.
  ''' </summary>
  Public Overrides Property Serializer As ElementSerializer(Of String)
  Public Overrides Property Deserializer As ElementDeserializer(Of String)

  ''' <summary>
  ''' Assigned in each constructor, not at declaration.
  ''' </summary>
  Private _NodeType As MetaStoreNodeType
  ''' <summary>
  ''' Retrieve static node type information
  ''' </summary>
  Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
    Get
      Return _NodeType
    End Get
  End Property

  ''' <summary>
  ''' Initialize a new instance of the PasswordProperty with masked display converters
  ''' </summary>
  Public Sub New()
    ' Text passes through unchanged, and Nothing becomes empty.
    Me.Serializer = Function(v) v.Value.ValueOrEmpty
    Me.Deserializer = Function(d) d.ValueOrEmpty

    Me._NodeType = NodeTypeInfo
    'Since passwords are encrypted, default DisplayToElement and Element toDisplay implementations would be to simply show the
    'Serialized (encrypted) versions of the string.  This is problematic if you must produce edit text fields of the serialized values. Since
    'the default for FromElement/ToElement would be to simply show/edit the encrypted string.
    Me.ElementToDisplayConverter = Function(v) "****"
    '  Since edit FromElement / ToElement use the same function, we need to check for the "****" string and translate that back to the original encrypted string.
    '  Note: this can happen during runtime cases where data is not being read from elements but instead via "SetValue" calls. In most cases this was 
    '  happening with the 'SetDefault() calls.
    Me.DisplayToElementConverter = Function(v, c)
                                     ' Every password displays as "****" whatever its length.
                                     ' Submitting "****" unchanged returns the current
                                     ' serialized text, so an untouched field keeps the stored
                                     ' password. Any other text replaces it, which means "****"
                                     ' itself can't be set this way.
                                     If v = "****" Then
                                       Return c.SerializedValue '// Since we are using 'SetDefault', we need to use the serialized value, not the value
                                     Else
                                       Return v
                                     End If
                                   End Function
  End Sub

  ''' <summary>
  ''' Initialize a new instance of the PasswordProperty
  ''' </summary>
  Public Sub New(Optional defaultValue As String = "", Optional isOptional As Boolean = False)
    ' Sets no display converters, so this overload does not mask the value. Only the
    ' parameterless constructor masks.
    MyBase.New(defaultValue, "", Nothing, "", PropertyTarget.All, isOptional)

    Me.Serializer = Function(v) v.Value.ValueOrEmpty
    Me.Deserializer = Function(d) d.ValueOrEmpty

    Me._NodeType = NodeTypeInfo
  End Sub

End Class
