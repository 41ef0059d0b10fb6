''' <summary>
''' StringProperty variant with its own shared node type, whose fourth constructor argument is
''' False; converters and serializers come from StringProperty's parameterless constructor.
''' </summary>
Public Class StringKeyProperty
	Inherits StringProperty


	Private Shared NodeTypeInfo As MetaStoreNodeType = New MetaStoreNodeType(Guid.Parse("{97EAA768-6D5B-47FA-BE96-619327C170C1}"), "String Key Property", HasValues.HasValues, False, "", ValueEditMode.UseAppFrameworkEditor)
	Private _NodeType As MetaStoreNodeType = NodeTypeInfo
	Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
		Get
			Return _NodeType
		End Get
	End Property
End Class
