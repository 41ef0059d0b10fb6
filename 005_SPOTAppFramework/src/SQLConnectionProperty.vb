''' <summary>
''' Metadata property whose value is a SQLConnectionInfo; all instances share one static node type
''' that asks for a custom editor, and the display converter shows the password-masked connection
''' string, or empty text for a null value.
''' </summary>
Public Class SQLConnectionProperty
	Inherits MetaStoreProperty(Of SQLConnectionInfo)

	Private Shared NodeTypeInfo As MetaStoreNodeType = New MetaStoreNodeType(Guid.Parse("{60BEE9D6-CA00-4F7E-8FEC-0F1043DCAD30}"), "SQL Connection Property", HasValues.HasValues, True, "", ValueEditMode.UseCustomEditor)
	Private _NodeType As MetaStoreNodeType = NodeTypeInfo

	Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
		Get
			Return _NodeType
		End Get
	End Property

	Public Sub New()
		Me.New(String.Empty)
	End Sub

	Public Sub New(ByVal caption As String, Optional isRequired As Boolean = False)
		Me.Caption = caption
		Me.IsRequired = isRequired
		Me.ElementToDisplayConverter = Function(value As SQLConnectionInfo) If(value Is Nothing, String.Empty, value.SecureConnectionString)
	End Sub

End Class
