''' <summary>
''' Shared scale factors and color markup strings; ScaleX and ScaleY are zero until assigned, and
''' the nested class holds markup tags for standard, namespace, type, generic type, parameter and
''' parameter error text.
''' </summary>
Friend Class Styles

	Public Shared ScaleX As Single
	Public Shared ScaleY As Single

	Friend Class AppMethodAndTypeStyles
		Public Shared StandardColorMarkup As String = $"<color=255,255,255>"
		Public Shared NamespaceColorMarkup As String = $"<color=204,255,204>"
		Public Shared TypeColorMarkup As String = $"<color=153,217,234>"
		Public Shared GenericTypeColorMarkup As String = $"<color=204,255,204>"
		Public Shared ParameterColorMarkup As String = $"<color=orange>"
		Public Shared ParameterErrorMarkup As String = $"<color=red>"
	End Class
End Class
