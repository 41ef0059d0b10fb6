' Keyed collection node whose elements are TElement containers, stored in insertion order with a
' separate set of removed elements. Initialize sets this node up like a container, but builds its
' ChildNodes from a throwaway TElement prototype, so the tree describes the shape of one element.
' It then attaches each stored element through InitializeInstance. InitializeMember must run
' first, because it reads the ItemID that every element receives as its InstanceID. Remove,
' GetOrCreate, ChangeKey and the indexers work directly on the element store.
Imports System.Collections.Generic
Imports System.Linq
Imports System
Imports System.Reflection

Public Class MetaStoreDictionary(Of TElement As {MetaStoreContainer, New})
	Inherits MetaStoreNode

	''' <summary>
	''' Shared descriptor; both constructors point every instance's NodeType at this one object.
	''' </summary>
	Public Shared NodeTypeInfo As MetaStoreNodeType =
		New MetaStoreNodeType("{0E21255A-C5A0-4840-A6A7-E5C7C4DACB8E}", "Collection", HasValues.NoValues,
		                      False, "", ValueEditMode.NotEditable)

	Public Sub New()
		Me._NodeType = NodeTypeInfo
		Me.LocalizedSingularNames = New Dictionary(Of String, String)()
		_elements = New OrderedDictionary(Of TElement)()
		_deletedElements = New OrderedDictionary(Of TElement)()
	End Sub

	Public Sub New(Optional caption As String = "", Optional description As String = "",
	               Optional singularName As String = "")
		Me._NodeType = NodeTypeInfo
		Me.LocalizedSingularNames = New Dictionary(Of String, String)()
		_elements = New OrderedDictionary(Of TElement)()
		_deletedElements = New OrderedDictionary(Of TElement)()
		Me.Caption = caption
		Me.Description = description
		Me.SingularName = singularName
	End Sub

	Private _NodeType As MetaStoreNodeType

	Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
		Get
			Return Me._NodeType
		End Get
	End Property

	Public Overridable Property SingularName As String
	Public Overridable Property LocalizedSingularNames As Dictionary(Of String, String)
	Public Overridable Property ElementEditor As Action(Of Topology, AppInstanceInfo, TElement)
	Public Overridable Property DictionaryEditor As Action(Of Topology, AppInstanceInfo, SortedDictionary(Of String, TElement))

	''' <summary>
	''' Guid written into every element's InstanceID. It is filled from an ItemIDAttribute in
	''' InitializeMember, and InitializeInstance fails while it is Guid.Empty.
	''' </summary>
	Public Property ItemID As Guid

	Public Overrides Function Initialize(context As AppRuntimeContext, root As MetaStoreNode,
	                                     parent As MetaStoreNode,
	                                     Optional removeNonRootValues As Boolean = False) _
			As OperationResult(Of Boolean)

		Try
			Dim x = Me
			Dim x_ChildNodes As SortedDictionary(Of String, MetaStoreNode) = New SortedDictionary(Of String,
																					MetaStoreNode)
			Dim sKey = String.Empty
			Dim element As TElement
			With x
				If String.IsNullOrEmpty(.LexicalKey) Then
					.LexicalKey = x.GetType().Name
				End If
				.OriginalLexicalKey = .LexicalKey
				.Context = context
				.Root = root
				.Parent = parent
			End With

			' These are the same checks the container runs, but here they run before any
			' reflection, so a failure leaves ChildNodes untouched.
			If (String.IsNullOrEmpty(x.LexicalKey)) Then
				Return FailResult(Of Boolean)(String.Format("LexicalKey for property with path {0} is missing",
				                                            x.Path))
			End If

			If (x.InstanceID = Guid.Empty) Then
				Return FailResult(Of Boolean)(String.Format("InstanceID for property with path {0} is missing",
				                                            x.Path))
			End If

			'evaluate TElement properties
			element = New TElement()
			For Each p In element.GetType().GetRuntimeProperties()
				If p.PropertyType.IsSubclassOfType(GetType(MetaStoreNode)) Then
					Dim n As MetaStoreNode = p.GetValue(element)
					If n Is Nothing Then
						n = Activator.CreateInstance(p.PropertyType)
						p.SetValue(element, n)
					End If

					If String.IsNullOrEmpty(n.LexicalKey) Then
						n.LexicalKey = p.Name
					End If

					n.InitializeMember(p)
					' Same sort key as the container: Ordinal 2 and key "City" give "000002:City",
					' and an unset Ordinal sorts as 100000, after any explicit ordinal up to
					' 99999. A repeated sort key throws, and the Catch below turns that into an
					' exception result.
					sKey = String.Format("{0:D6}:{1}", If(n.Ordinal = 0, 100000, n.Ordinal), n.LexicalKey)
					x_ChildNodes.Add(sKey, n)
				End If
			Next

			For Each f As FieldInfo In element.GetType().GetTypeInfo().GetFields()
				If f.FieldType.IsSubclassOfType(GetType(MetaStoreNode)) Then
					Dim n As MetaStoreNode = f.GetValue(element)
					If n Is Nothing Then
						n = Activator.CreateInstance(f.FieldType)
						f.SetValue(element, n)
					End If

					If String.IsNullOrEmpty(n.LexicalKey) Then
						n.LexicalKey = f.Name
					End If

					n.InitializeMember(f)
					sKey = String.Format("{0:D6}:{1}", If(n.Ordinal = 0, 100000, n.Ordinal), n.LexicalKey)
					x_ChildNodes.Add(sKey, n)
				End If
			Next

			' reorder our childnodes

			If Me.ChildNodes.Count > 0 Then Me.ChildNodes.Clear()

			For Each n In x_ChildNodes.Values
				Me.ChildNodes.Add(n.LexicalKey, n)
			Next

			' Each stored element is bound to this node here; the result of InitializeInstance is
			' not checked.
			For Each i As TElement In _elements
				Me.InitializeInstance(i)
			Next

			x_ChildNodes.Clear()

			x.IsInitialized = True
			' Unlike the container, removeNonRootValues from the caller is passed through
			' unchanged.
			Return InitializeChildNodes(x, context, root, removeNonRootValues)

		Catch ex As Exception
			Return ExceptionResult(Of Boolean)(ex)
		End Try
	End Function

	Public Function InitializeInstance(instance As MetaStoreNode) As OperationResult(Of Boolean)
		' Parent, Root and Context are assigned before the ItemID check, so an element is attached
		' even when this returns a failure.
		instance.Parent = Me
		instance.Root = Me.Root
		instance.Context = Me.Context
		If Me.ItemID = Guid.Empty Then
			Return FailResult(Of Boolean)(String.Format("ItemID for dictionary node with path {0} is missing", Me.Path))
		End If

		' All elements share the same InstanceID; their keys are what tell them apart.
		instance.InstanceID = Me.ItemID
		' An element is initialized only once; the flag is forced to True afterwards, whatever
		' Initialize returned.
		If instance.IsInitialized = False Then
			instance.Initialize(Me.Context, Me.Root, Me)
		End If

		instance.IsInitialized = True
		' The Boolean becomes a success result through OperationResult's conversion from Boolean.
		Return True
	End Function


	Private _elements As OrderedDictionary(Of TElement)
	Private _deletedElements As OrderedDictionary(Of TElement)

	''' <summary>
	''' Only an element whose NodeInstanceID is set and non-empty is kept in the deleted set,
	''' replacing any earlier deleted entry with the same key; one without such an id is simply
	''' dropped. An unknown key does nothing.
	''' </summary>
	Public Sub Remove(key As String)
		If _elements.ContainsKey(key) Then
			If _elements(key).NodeInstanceID.HasValue AndAlso
			   _elements(key).NodeInstanceID.Value <> Guid.Empty Then
				_deletedElements(key) = _elements(key)
			End If
			_elements.Remove(key)
		End If
	End Sub

	''' <summary>
	''' This is a case-insensitive linear scan, so "Home" matches "HOME", whereas the indexers,
	''' Remove and GetOrCreate use _elements' own lookup.
	''' </summary>
	Public Function ContainsKey(key As String) As Boolean
		If _elements Is Nothing Then Return False

		For Each k In _elements.Keys()
			If k.ToUpperInvariant() = key.ToUpperInvariant() Then Return True
		Next

		Return False
	End Function

	Public Sub ChangeKey(oldKey As String, newKey As String)
		If _elements Is Nothing Then Exit Sub
		' The element's LexicalKey is renamed together with its dictionary key, keeping the two
		' equal as GetOrCreate sets them.
		_elements(oldKey).LexicalKey = newKey
		_elements.ChangeKey(oldKey, newKey)
	End Sub

	Default Public ReadOnly Property ItemAt(key As String) As TElement
		Get
			Return _elements(key)
		End Get
	End Property

	Default Public ReadOnly Property ItemAt(index As Int32) As TElement
		Get
			Return _elements(index)
		End Get
	End Property

	''' <summary>
	''' A new element gets its key as LexicalKey but is not initialized here; InitializeInstance
	''' attaches it on the next Initialize.
	''' </summary>
	Public Function GetOrCreate(key As String) As TElement
		If Not _elements.ContainsKey(key) Then
			Dim x As TElement = New TElement()
			x.LexicalKey = key
			_elements.Add(key, x)
		End If

		Return _elements(key)
	End Function

	Public ReadOnly Property Keys() As IEnumerable(Of String)
		Get
			Return _elements.Keys()
		End Get
	End Property

	Public ReadOnly Property Items() As IEnumerable(Of TElement)
		Get
			Return _elements.Values()
		End Get
	End Property

	Public ReadOnly Property DeletedKeys() As IEnumerable(Of String)
		Get
			Return _deletedElements.Keys()
		End Get
	End Property

	Public ReadOnly Property DeletedItems() As IEnumerable(Of TElement)
		Get
			Return _deletedElements.Values()
		End Get
	End Property

	''' <summary>
	''' A non-zero Status from the base is returned unchanged. Without an ItemIDAttribute, ItemID
	''' keeps its current value, which is Guid.Empty on a fresh node.
	''' </summary>
	Public Overrides Function InitializeMember(m As MemberInfo) As OperationResult(Of Boolean)
		Dim r = MyBase.InitializeMember(m)
		If r.Status <> 0 Then
			Return r
		End If

		Dim idAttribute = m.GetCustomAttribute(Of ItemIDAttribute)()
		If idAttribute IsNot Nothing Then
			Me.ItemID = idAttribute.ID
		End If

		Return True
	End Function

End Class
