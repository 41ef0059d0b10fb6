''' <summary>
''' Compares dictionaries of child elements that make their own change trees.
''' </summary>
Partial Public Class ChangeTree

  ''' <summary>
  ''' Like the string-dictionary Compare: nothing is recorded when both sides are missing or
  ''' empty. A key only in the current side is an added instance whose members are all new, a key
  ''' only in the previous side is a removed instance, and a key on both sides becomes an instance
  ''' node holding the child's own changes.
  ''' </summary>
  Private Sub InternalDictionaryCompare(Of TRoot, TElement, TChild As IChangeTreeGenerator(Of TRoot, TChild))(currentRoot As TRoot, previousRoot As TRoot,
                                                                                                           containerName As String,
                                                                                                           currentElement As TElement,
                                                                                                           previousElement As TElement,
                                                                                                           f As Func(Of TRoot, TElement, SortedDictionary(Of String, TChild)),
                                                                                                           collapse As Boolean)

    Dim currentDictionary As SortedDictionary(Of String, TChild) = If(currentElement IsNot Nothing, f(currentRoot, currentElement), Nothing)
    If currentDictionary Is Nothing Then currentDictionary = New SortedDictionary(Of String, TChild)
    Dim previousDictionary As SortedDictionary(Of String, TChild) = If(previousElement IsNot Nothing, f(previousRoot, previousElement), Nothing)
    If previousDictionary Is Nothing Then previousDictionary = New SortedDictionary(Of String, TChild)

    If currentDictionary.Count = 0 AndAlso previousDictionary.Count = 0 Then Return

    If Not Nodes.ContainsKey(containerName) Then Nodes(containerName) = New ChangeTree(containerName, ChangeTreeNodeType.Container)
    Dim currentChangeTree As ChangeTree = If(collapse, Me, Nodes(containerName))

    ' Changed and New: Instances
    For Each keyValuePair As KeyValuePair(Of String, TChild) In currentDictionary
      If keyValuePair.Value Is Nothing Then Continue For
      Dim childTree As ChangeTree
      Dim previousChild As TChild = Nothing
      If previousDictionary.TryGetValue(keyValuePair.Key, previousChild) AndAlso previousChild IsNot Nothing Then
        childTree = currentChangeTree.Path(keyValuePair.Key, ChangeTreeNodeType.Instance)
      Else
        childTree = currentChangeTree.IncludeNew(keyValuePair.Key, String.Empty, ChangeTreeNodeType.Instance)
      End If
      keyValuePair.Value.AddToChangeTree(currentRoot, previousRoot, childTree, previousChild)
    Next

    ' Removed: Instances
    For Each previousKeyValuePair As KeyValuePair(Of String, TChild) In previousDictionary.Where(Function(y) y.Value IsNot Nothing AndAlso Not (currentDictionary.ContainsKey(y.Key) AndAlso currentDictionary(y.Key) IsNot Nothing))
      currentChangeTree.IncludeRemoved(previousKeyValuePair.Key, String.Empty, ChangeTreeNodeType.Instance)
    Next

  End Sub

  ''' <summary>
  ''' A Dictionary is compared in key order, the same as a SortedDictionary.
  ''' </summary>
  Private Sub InternalDictionaryCompare(Of TRoot, TElement, TChild As IChangeTreeGenerator(Of TRoot, TChild))(currentRoot As TRoot, previousRoot As TRoot,
                                                                                                           containerName As String,
                                                                                                           currentElement As TElement,
                                                                                                           previousElement As TElement,
                                                                                                           f As Func(Of TRoot, TElement, Dictionary(Of String, TChild)),
                                                                                                           collapse As Boolean)
    InternalDictionaryCompare(Of TRoot, TElement, TChild)(currentRoot, previousRoot, containerName, currentElement, previousElement,
                              Function(t, x)
                                Dim d = f(t, x)
                                Return If(d Is Nothing, Nothing, New SortedDictionary(Of String, TChild)(d))
                              End Function, collapse)
  End Sub

End Class
