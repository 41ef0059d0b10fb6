' Initializes a root container node by reflecting over its own public properties and fields whose
' types derive from MetaStoreNode, and treating each one as a child. Initialize first binds the
' context, root and parent and fixes the node's key. It then creates any missing child instances,
' names them and sorts them through a buffer keyed by ordinal and name. It checks the node's own
' key and InstanceID and rebuilds ChildNodes in sorted order before handing off to
' InitializeChildNodes. Any exception becomes an exception result instead of propagating.
Imports System.Collections.Generic
Imports System.Linq
Imports System
Imports System.Reflection

Public Class MetaStoreContainer
	Inherits MetaStoreNode

	''' <summary>
	''' Shared descriptor; the constructor points every instance's NodeType at this one object.
	''' </summary>
	Public Shared NodeTypeInfo As MetaStoreNodeType =
		New MetaStoreNodeType("{67CE057E-953A-4652-AB36-C685C7E57013}", "Node Root", HasValues.NoValues,
		                      False, "", ValueEditMode.NotEditable)

	Public Sub New()
		Me._NodeType = NodeTypeInfo
	End Sub

	Private _NodeType As MetaStoreNodeType

	Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
		Get
			Return Me._NodeType
		End Get
	End Property

	Public Overrides Function Initialize(context As AppRuntimeContext, root As MetaStoreNode,
	                                     parent As MetaStoreNode,
	                                     Optional removeNonRootValues As Boolean = False) _
		As OperationResult(Of Boolean)

		Try
			Dim x = Me
			Dim x_ChildNodes As SortedDictionary(Of String, MetaStoreNode) = New SortedDictionary(Of String,
				MetaStoreNode)
			Dim sKey = String.Empty
			With x
				If String.IsNullOrEmpty(.LexicalKey) Then
					' A container with no key is named after its runtime type, for example
					' "MetaStoreContainer".
					.LexicalKey = x.GetType().Name
				End If
				.OriginalLexicalKey = .LexicalKey
				.Context = context
				.Root = root
				.Parent = parent
			End With

			' A null member is replaced by a new instance of its declared type, which needs a
			' parameterless constructor, and is written back so later reads see it.
			For Each p In x.GetType().GetTypeInfo().GetProperties()
				If p.PropertyType.IsSubclassOfType(GetType(MetaStoreNode)) Then
					Dim n As MetaStoreNode = p.GetValue(x)
					If n Is Nothing Then
						n = Activator.CreateInstance(p.PropertyType)
						p.SetValue(x, n)
					End If

					If String.IsNullOrEmpty(n.LexicalKey) Then
						n.LexicalKey = p.Name
					End If

					n.InitializeMember(p)
					' Example: Ordinal 3 with key "Name" gives "000003:Name", while an unset
					' Ordinal (0) gives "100000:Name", so unordered children sort after ordered
					' ones and then by name.
					sKey = String.Format("{0:D6}:{1}", If(n.Ordinal = 0, 100000, n.Ordinal), n.LexicalKey)
					' A sort key that repeats, from equal ordinal and name, throws here and is
					' returned by the Catch as an exception result.
					x_ChildNodes.Add(sKey, n)
				End If
			Next

			For Each f As FieldInfo In x.GetType().GetTypeInfo().GetFields()
				If f.FieldType.IsSubclassOfType(GetType(MetaStoreNode)) Then
					Dim n As MetaStoreNode = f.GetValue(x)
					If n Is Nothing Then
						n = Activator.CreateInstance(f.FieldType)
						f.SetValue(x, n)
					End If

					If String.IsNullOrEmpty(n.LexicalKey) Then
						n.LexicalKey = f.Name
					End If

					n.InitializeMember(f)
					sKey = String.Format("{0:D6}:{1}", If(n.Ordinal = 0, 100000, n.Ordinal), n.LexicalKey)
					x_ChildNodes.Add(sKey, n)
				End If
			Next
			If (String.IsNullOrEmpty(x.LexicalKey)) Then
				Return FailResult(Of Boolean)(String.Format("LexicalKey for property with path {0} is missing",
					x.Path))
			End If

			' The caller must assign InstanceID before Initialize; Guid.Empty fails without
			' rebuilding ChildNodes.
			If (x.InstanceID = Guid.Empty) Then
				Return FailResult(Of Boolean)(String.Format("InstanceID for property with path {0} is missing",
					x.Path))
			End If

			x.IsInitialized = True
			' reorder our childnodes

			If Me.ChildNodes.Count > 0 Then Me.ChildNodes.Clear()

			' The SortedDictionary yields values in sort-key order, which sets the insertion order
			' of ChildNodes, now keyed by LexicalKey alone.
			For Each n In x_ChildNodes.Values
				x.ChildNodes.Add(n.LexicalKey, n)
			Next

			x_ChildNodes.Clear()
			' Children are always initialized with removeNonRootValues False, whatever the caller
			' passed.
			Return InitializeChildNodes(x, context, root, False)

		Catch ex As Exception
			Return ExceptionResult(Of Boolean)(ex)
		End Try
	End Function

End Class
