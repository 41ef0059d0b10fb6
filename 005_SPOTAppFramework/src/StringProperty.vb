' String-valued metadata property whose display form escapes backslash, CR, LF and tab as
' two-character sequences and shows a null or empty value as <Empty>. Both constructors install
' the same four delegates: display escaping, the matching unescape, and a serializer and
' deserializer that turn null into an empty string. The widening conversion lets a plain string
' stand where a StringProperty is expected, using it as the default value.
Imports System.Text.RegularExpressions

Public Class StringProperty
	Inherits MetaStoreProperty(Of String)

	Private Shared NodeTypeInfo As MetaStoreNodeType = New MetaStoreNodeType(Guid.Parse("{FB9494B4-B271-47E9-B647-D32C50489116}"), "String Property", HasValues.HasValues, True, "", ValueEditMode.UseAppFrameworkEditor)
	Private _NodeType As MetaStoreNodeType = NodeTypeInfo
	Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
		Get
			Return _NodeType
		End Get
	End Property

	Public Overrides Property ElementToDisplayConverter As ElementToDisplayConverter(Of String)
	Public Overrides Property DisplayToElementConverter As DisplayToElementConverter(Of String)
	Public Overrides Property Serializer As ElementSerializer(Of String)
	Public Overrides Property Deserializer As ElementDeserializer(Of String)
	Public Overridable Property MaxLength As Integer?

	Private Shared Function UnescapeDisplay(v As String) As String
		' Reverses the display escaping in a single left-to-right pass, so the text \\n becomes a
		' backslash followed by n, not a newline; any other backslash sequence is left unchanged.
		Return Regex.Replace(v, "\\[\\rnt]", Function(m As Match) If(m.Value = "\r", vbCr, If(m.Value = "\n", vbLf, If(m.Value = "\t", vbTab, "\"))))
	End Function

	Public Sub New()
		' Backslashes are doubled first so that the escapes added afterwards are not doubled
		' again; a value that is literally <Empty> displays the same as an empty one and reads
		' back as empty.
		Me.ElementToDisplayConverter = Function(v As String) If(v.ValueOrEmpty = String.Empty, "<Empty>", v.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t"))
		Me.DisplayToElementConverter = Function(v As String, c As MetaStoreValue(Of String)) If(v = "<Empty>", String.Empty, UnescapeDisplay(v))
		Me.Serializer = Function(v As MetaStoreValue(Of String)) v.Value.ValueOrEmpty
		Me.Deserializer = Function(d As String) d.ValueOrEmpty
	End Sub

	Public Sub New(defaultValue As String, Optional allowedValues As IEnumerable(Of String) = Nothing, Optional ByVal isRequired As Boolean = False)
		MyBase.New(defaultValue, "", allowedValues, "", PropertyTarget.All, False)
		Me.IsRequired = isRequired

		Me.ElementToDisplayConverter = Function(v As String) If(v.ValueOrEmpty = String.Empty, "<Empty>", v.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t"))
		Me.DisplayToElementConverter = Function(v As String, c As MetaStoreValue(Of String)) If(v = "<Empty>", String.Empty, UnescapeDisplay(v))
		Me.Serializer = Function(v As MetaStoreValue(Of String)) v.Value.ValueOrEmpty
		Me.Deserializer = Function(d As String) d.ValueOrEmpty
	End Sub

	Public Shared Widening Operator CType(ByVal value As String) As StringProperty
		Return New StringProperty(value)
	End Operator

End Class
