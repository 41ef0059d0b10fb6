Option Explicit On

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq

''' <summary>
''' The children of a VTree node: kept sorted by key or in insertion order, with or without duplicate keys.
''' Indexes are 1-based (0 = not found); a key lookup takes the n-th instance of that key.
''' </summary>
Friend Class VCollection
  Implements IEnumerable(Of VTree)

  Private ReadOnly items As New List(Of VTree)
  Private isSorted As Boolean
  Private bAllowDuplicates As Boolean
  Private serial As Integer

  Sub New(sorted As Boolean, allowDuplicates As Boolean)
    isSorted = sorted
    bAllowDuplicates = allowDuplicates
  End Sub

  Public ReadOnly Property Count As Integer
    Get
      Return items.Count
    End Get
  End Property

  Public Property Sorted As Boolean
    Get
      Return isSorted
    End Get
    Set(value As Boolean)
      If value AndAlso Not isSorted Then
        Dim ordered As List(Of VTree) = items.OrderBy(Function(node) node.sKey, StringComparer.Ordinal).ToList
        items.Clear()
        items.AddRange(ordered)
      End If
      isSorted = value
    End Set
  End Property

  Public Property AllowDuplicates As Boolean
    Get
      Return bAllowDuplicates
    End Get
    Set(value As Boolean)
      bAllowDuplicates = value
    End Set
  End Property

  Public Sub Add(child As VTree)
    CheckDuplicate(child.sKey, Nothing)
    Place(child, items.Count)
  End Sub

  Public Sub Clear()
    items.Clear()
  End Sub

  Public Function Exists(key As String) As Boolean
    Return IndexOf(key, 1) > 0
  End Function

  Public Function GetChild(key As String, instance As Integer) As VTree
    Dim index As Integer = IndexOf(key, instance)
    Return If(index = 0, Nothing, items(index - 1))
  End Function

  ''' <summary>
  ''' Position of the given instance of a key (or of an internal key), 0 if absent
  ''' </summary>
  Public Function IndexOf(key As String, instance As Integer) As Integer
    Dim found As Integer = 0

    For loopVar As Integer = 0 To items.Count - 1
      If items(loopVar).sKey = key OrElse items(loopVar).sInternalkey = key Then
        found += 1
        If found = instance Then
          Return loopVar + 1
        End If
      End If
    Next

    Return 0
  End Function

  Public Function IndexOf(node As VTree) As Integer
    Return items.IndexOf(node) + 1
  End Function

  Default Public Property Item(index As Integer) As VTree
    Get
      CheckIndex(index)
      Return items(index - 1)
    End Get
    Set(value As VTree)
      CheckIndex(index)
      CheckDuplicate(value.sKey, items(index - 1))
      items.RemoveAt(index - 1)
      Place(value, index - 1)
    End Set
  End Property

  Default Public Property Item(key As String, instance As Integer) As VTree
    Get
      Return items(FindKey(key, instance) - 1)
    End Get
    Set(value As VTree)
      Item(FindKey(key, instance)) = value
    End Set
  End Property

  Public Sub Remove(key As String, instance As Integer)
    items.RemoveAt(FindKey(key, instance) - 1)
  End Sub

  Public Sub Remove(index As Integer)
    CheckIndex(index)
    items.RemoveAt(index - 1)
  End Sub

  ''' <summary>
  ''' Moves a node so that it stands before the node now at newPosition (Count + 1 = last); returns its new index
  ''' </summary>
  Public Function ReIndex(node As VTree, newPosition As Integer) As Integer
    Dim index As Integer = FindNode(node)

    If newPosition < 1 OrElse newPosition > items.Count + 1 Then
      Throw New ArgumentOutOfRangeException(NameOf(newPosition))
    End If

    items.RemoveAt(index - 1)
    If newPosition > index Then
      newPosition -= 1
    End If
    items.Insert(newPosition - 1, node)

    Return newPosition
  End Function

  Public Sub ReKey(node As VTree, newKey As String)
    Dim index As Integer = FindNode(node)

    CheckDuplicate(newKey, node)
    items.RemoveAt(index - 1)
    node.sKey = newKey
    Place(node, index - 1)
  End Sub

  Public Function GetEnumerator() As IEnumerator(Of VTree) Implements IEnumerable(Of VTree).GetEnumerator
    Return items.GetEnumerator
  End Function

  Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
    Return GetEnumerator()
  End Function

  ' inserts at the given 0-based position, or when sorted at the nearest position in key order
  Private Sub Place(node As VTree, position As Integer)
    If isSorted Then
      While position > 0 AndAlso String.CompareOrdinal(items(position - 1).sKey, node.sKey) > 0
        position -= 1
      End While
      While position < items.Count AndAlso String.CompareOrdinal(items(position).sKey, node.sKey) < 0
        position += 1
      End While
    End If

    serial += 1
    node.sInternalkey = node.sKey & ChrW(0) & serial
    items.Insert(position, node)
  End Sub

  Private Sub CheckDuplicate(key As String, replaced As VTree)
    If Not bAllowDuplicates AndAlso items.Any(Function(node) node IsNot replaced AndAlso node.sKey = key) Then
      Throw New ArgumentException("Duplicate key '" & key & "'")
    End If
  End Sub

  Private Sub CheckIndex(index As Integer)
    If index < 1 OrElse index > items.Count Then
      Throw New IndexOutOfRangeException
    End If
  End Sub

  Private Function FindKey(key As String, instance As Integer) As Integer
    Dim index As Integer = IndexOf(key, instance)
    If index = 0 Then
      Throw New KeyNotFoundException("Path = '" & key & "'")
    End If
    Return index
  End Function

  Private Function FindNode(node As VTree) As Integer
    Dim index As Integer = IndexOf(node)
    If index = 0 Then
      Throw New ArgumentOutOfRangeException(NameOf(node), "ChildNode is not a member of this collection")
    End If
    Return index
  End Function
End Class
