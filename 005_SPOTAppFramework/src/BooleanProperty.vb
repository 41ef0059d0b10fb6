' Defines a Boolean metastore property whose node type uses the app framework editor. Both
' constructors call Init after the base constructor, which limits the allowed values to True and
' False and installs the two converters between display text and Boolean.
Partial Public Class BooleanProperty
  Inherits MetaStoreProperty(Of Boolean)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{5236FC25-C3C6-4926-9F12-F0A9CC158718}"), "Boolean Property", HasValues.HasValues, True, "", ValueEditMode.UseAppFrameworkEditor)
  Public Overrides ReadOnly Property NodeType As MetaStoreNodeType = NodeTypeInfo

  Public Sub New()
    MyBase.New
    Init()
  End Sub

  Public Sub New(ByVal rootValue As Boolean, Optional ByVal caption As String = "", Optional isRequired As Boolean = False)
    MyBase.New(rootValue, caption, Nothing, "", PropertyTarget.All, isRequired)

    Init()
  End Sub

  Private Sub Init()
    SetAllowedValues({True, False})
    Me.DisplayToElementConverter = Function(display As String, v As MetaStoreValue(Of Boolean))
                                     Dim T = display.ToUpper.Trim
                                     ' The check ignores case and surrounding spaces, so " yes ",
                                     ' "y", "1" and "-1" all give True. Any other text, such as
                                     ' "No" or "abc", gives False rather than an error.
                                     If (T = "Y") OrElse (T = "YES") OrElse (T = "TRUE") OrElse (T = "1") OrElse (T = "-1") Then Return True
                                     Return False
                                   End Function
    Me.ElementToDisplayConverter = Function(v As Boolean)
                                     ' The output is always "True" or "False", and both round-trip
                                     ' through the parser above.
                                     Return If(v, "True", "False")
                                   End Function
  End Sub
End Class
