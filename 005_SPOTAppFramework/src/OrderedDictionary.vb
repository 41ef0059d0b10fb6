' Stores string keys and values in two parallel lists, so an item is reachable either by its key
' or by its insertion position. Each mutating member changes both lists together so that they stay
' aligned. Key lookups scan the key list linearly and use the first match. Add, Include and Insert
' do not reject duplicate keys. Plain enumeration yields values in list order, while the
' KeyValuePair enumeration pairs each key with its value.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq
Public Class OrderedDictionary(Of TValue As MetaStoreNode)
    Inherits CrossAppDomainObject
    Implements IEnumerable(Of TValue)
    Implements IEnumerable(Of KeyValuePair(Of String, TValue))

    ''' <summary>
    ''' k and v must always have the same length. The key at index i names the value at index i.
    ''' </summary>
    Private k As New List(Of String)
    Private v As New List(Of TValue)

    Public ReadOnly Property Count As Integer
        Get
            Return Me.k.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Positional access reads the value list directly, and an index outside 0 to Count - 1 throws
    ''' from List.
    ''' </summary>
    Default Public ReadOnly Property Item(index As Integer) As TValue
        Get
            Return Me.v(index)
        End Get
    End Property

    Default Public Property Item(key As String) As TValue
        Get
            ' Contains and IndexOf each scan the key list, and a missing key throws
            ' KeyNotFoundException rather than returning Nothing.
            If Me.k.Contains(key) Then
                Dim index As Integer = Me.k.IndexOf(key)
                Return Me.v(index)
            Else
                Throw New KeyNotFoundException(String.Format("Key {0} not found in", key))
            End If
        End Get
        Set
            ' An existing key keeps its position and only its value is replaced. A new key is
            ' appended, so it becomes the last item in ordinal order.
            If Me.k.Contains(key) Then
                Dim index As Integer = Me.k.IndexOf(key)
                Me.v(index) = value
            Else
                Me.k.Add(key)
                Me.v.Add(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' There is no duplicate check here. After Add("a", x) and Add("a", y), Item("a") returns x,
    ''' and y is reachable only by index 1.
    ''' </summary>
    Public Sub Add(key As String, item As TValue)
        Me.v.Add(item)
        Me.k.Add(key)
    End Sub

    Public Function Include(key As String, item As TValue) As TValue
        Me.v.Add(item)
        Me.k.Add(key)
        ' Returns the item just appended, which lets a caller add and keep a reference in one
        ' expression.
        Return Me.v(Me.v.Count - 1)
    End Function

    Public Function Keys() As IEnumerable(Of String)
        Return Me.k
    End Function

    Public Function Values() As IEnumerable(Of TValue)
        Return Me.v
    End Function

    Public Sub Clear()
        Me.v.Clear()
        Me.k.Clear()
    End Sub

    Public Sub Insert(index As Integer, ByVal key As String, ByVal item As TValue)
        Me.v.Insert(index, item)
        Me.k.Insert(index, key)
    End Sub

    Public Sub RemoveAt(index As Integer)
        Me.v.RemoveAt(index)
        Me.k.RemoveAt(index)
    End Sub

    Public Function Contains(ByVal item As TValue) As Boolean
        Return Me.v.Contains(item)
    End Function

    Public Function ContainsKey(key As String) As Boolean
        Return Me.k.Contains(key)
    End Function

    Public Function IndexOf(item As TValue) As Integer
        Return Me.v.IndexOf(item)
    End Function

    Public Function Remove(key As String) As Boolean
        If Me.k.Contains(key) Then
            Dim index As Integer = k.IndexOf(key)
            Me.v.RemoveAt(index)
            Me.k.RemoveAt(index)
            Return True
        End If
        Return False
    End Function

    Public Sub ChangeKey(oldKey As String, newKey As String)
        ' Renames the key in place without moving its value. If oldKey is absent or newKey already
        ' exists, nothing happens and no error is raised.
        If Me.ContainsKey(oldKey) And Not Me.ContainsKey(newKey) Then
            Dim index As Integer = Me.k.IndexOf(oldKey)
            Me.k(index) = newKey
        End If
    End Sub

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.v.GetEnumerator()
    End Function

    ''' <summary>
    ''' For Each over the collection yields values only, in insertion order.
    ''' MetaStoreNode.InitializeChildNodes initializes child nodes in this order.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of TValue) Implements IEnumerable(Of TValue).GetEnumerator
        Return Me.v.GetEnumerator()
    End Function

    Private Iterator Function GetKeysEnumerator() As IEnumerator(Of KeyValuePair(Of String, TValue)) Implements IEnumerable(Of KeyValuePair(Of String, TValue)).GetEnumerator

        For i As Integer = 0 To k.Count - 1
            ' Pairs the key and value found at the same index, relying on the two lists staying
            ' aligned.
            Yield New KeyValuePair(Of String, TValue)(Me.Keys(i), Me.Values(i))
        Next

    End Function

End Class
