' Builds a tree of differences between a current and a previous version of an object graph, then
' renders it as JSON, a one-line count summary or an indented listing. Each node holds a name, a
' node type, a change type and old and new values, with its children in Nodes keyed by name. The
' Compare overloads take both roots and both versions of an element, read values through selector
' functions and add Added, Changed or Removed child nodes. Elements implementing
' IChangeTreeGenerator receive their own node through AddToChangeTree, which lets the comparison
' recurse. The rendering functions only read the finished tree, so every Compare call has to come
' first.
Imports System.IO

Imports System.Text 
''' <summary>
''' Class to capture changes in a Hierarchy of data and display it in a indented list
''' </summary>
''' <remarks>Usage: Add Changes based upon current versus previous state.  Display is a ToString method.
''' Must pass in a root object implementing the interface.</remarks>
Partial Public Class ChangeTree

  ''' <summary>
  ''' Also the key under which this node is stored in its parent's Nodes.
  ''' </summary>
  Public Property Name As String

  Public Property NodeType As ChangeTreeNodeType

  ''' <summary>
  ''' Starts as NoChange; a node with this value is still printed when a descendant holds a change,
  ''' because ContainsAnyChanges then looks at the children.
  ''' </summary>
  Public Property ChangeType As ChangeTreeChangeType = ChangeTreeChangeType.NoChange

  ''' <summary>
  ''' Child nodes keyed by name. The Include functions use Add, so a second child with the same name
  ''' throws ArgumentException, while Path and the container-creating Compare overloads reuse an
  ''' existing entry.
  ''' </summary>
  Public Property Nodes As New Dictionary(Of String, ChangeTree)

  ''' <summary>
  ''' Stays empty on Added nodes, just as NewValue stays empty on Removed nodes.
  ''' </summary>
  Public Property PreviousValue As String = String.Empty

  Public Property NewValue As String = String.Empty

  Public Property ErrorOrWarning As String = String.Empty


  ''' <summary>
  ''' Spaces per depth level in the indented listing, so a node three levels below the starting node
  ''' begins with 6 spaces.
  ''' </summary>
  Private Const IndentSpaces As Integer = 2


  Public Sub New()
  End Sub


  ''' <summary>
  ''' Used by Path and Compare to create grouping nodes; the change type defaults to NoChange, so
  ''' such nodes show only when they contain changes.
  ''' </summary>
  Public Sub New(name As String, nodeType As ChangeTreeNodeType, Optional ByVal changeType As ChangeTreeChangeType = ChangeTreeChangeType.NoChange)
    Me.Name = name
    Me.NodeType = nodeType
    Me.ChangeType = changeType
  End Sub

  ''' <summary>
  ''' Adds a child marked Added that holds the new value, and returns it so the caller can hang
  ''' further nodes under it. The name must not already be a key in Nodes, because Nodes.Add throws
  ''' ArgumentException on a duplicate.
  ''' </summary>
  Public Function IncludeNew(name As String, value As String, nodeType As ChangeTreeNodeType) As ChangeTree
    Dim changeTree As New ChangeTree With {.Name = name, .NodeType = nodeType, .ChangeType = ChangeTreeChangeType.Added, .NewValue = value}
    Nodes.Add(name, changeTree)
    Return changeTree
  End Function

  ''' <summary>
  ''' Same contract as IncludeNew, but the node keeps both values and is marked Changed; nothing
  ''' here checks that the values differ, so callers such as Compare test that first.
  ''' </summary>
  Public Function IncludeChanged(name As String, previousValue As String, newValue As String, nodeType As ChangeTreeNodeType) As ChangeTree
    Dim changeTree As New ChangeTree With {.Name = name, .NodeType = nodeType, .ChangeType = ChangeTreeChangeType.Changed, .PreviousValue = previousValue, .NewValue = newValue}
    Nodes.Add(changeTree.Name, changeTree)
    Return changeTree
  End Function

  ''' <summary>
  ''' Marks a child Removed and keeps only its old value; the duplicate-name rule of IncludeNew
  ''' applies.
  ''' </summary>
  Public Function IncludeRemoved(name As String, previousValue As String, nodeType As ChangeTreeNodeType) As ChangeTree
    Dim changeTree As New ChangeTree With {.Name = name, .NodeType = nodeType, .ChangeType = ChangeTreeChangeType.Removed, .PreviousValue = previousValue}
    Nodes.Add(changeTree.Name, changeTree)
    Return changeTree
  End Function

#Region "Nothing for now"

  ''' <summary>
  ''' Records a NoChange leaf, which adds only to the nochange tally and, having no children, is
  ''' left out of the indented listing.
  ''' </summary>
  Public Function IncludeUnchanged(name As String, value As String, nodeType As ChangeTreeNodeType) As ChangeTree
    Dim changeTree As New ChangeTree With {.Name = name, .NodeType = nodeType, .ChangeType = ChangeTreeChangeType.NoChange, .NewValue = value}
    Nodes.Add(name, changeTree)
    Return changeTree
  End Function

  ''' <summary>
  ''' When onlyIfTrue is given and returns False, no node is added and Nothing is returned, so
  ''' callers must check the result before using it. Otherwise the node is typed and marked Error,
  ''' and its text goes in ErrorOrWarning rather than in a value.
  ''' </summary>
  Public Function IncludeError(name As String, errorText As String, Optional ByVal onlyIfTrue As Func(Of Boolean) = Nothing) As ChangeTree

    If onlyIfTrue IsNot Nothing AndAlso onlyIfTrue() = False Then Return Nothing

    Dim changeTree As New ChangeTree With {.Name = name, .NodeType = ChangeTreeNodeType.[Error], .ChangeType = ChangeTreeChangeType.[Error], .ErrorOrWarning = errorText}
    Nodes.Add(name, changeTree)

    Return changeTree
  End Function

  ''' <summary>
  ''' Same as IncludeError but for warnings, which the summary counts and the listing prefixes
  ''' separately.
  ''' </summary>
  Public Function IncludeWarning(name As String, warningText As String, Optional ByVal onlyIfTrue As Func(Of Boolean) = Nothing) As ChangeTree

    If onlyIfTrue IsNot Nothing AndAlso onlyIfTrue() = False Then Return Nothing
    Dim changeTree As New ChangeTree With {.Name = name, .NodeType = ChangeTreeNodeType.Warning, .ChangeType = ChangeTreeChangeType.Warning, .ErrorOrWarning = warningText}
    Nodes.Add(name, changeTree)

    Return changeTree
  End Function


#End Region
  ''' <summary>
  ''' Get-or-create for a child. An existing node is returned unchanged, even if its type differs
  ''' from nodeTypeIfNew, so repeated calls with one name yield one node; unlike the Include
  ''' functions, this never throws on an existing name.
  ''' </summary>
  Public Function Path(name As String, Optional nodeTypeIfNew As ChangeTreeNodeType = ChangeTreeNodeType.Container) As ChangeTree
    If Nodes.ContainsKey(name) = False Then Nodes(name) = New ChangeTree(name, nodeTypeIfNew, ChangeTreeChangeType.NoChange)
    Return Nodes(name)
  End Function


  ''' <summary>
  ''' Compares two string dictionaries produced by f for the current and the previous element.
  ''' Example: previous {A=1, B=2, D=5} and current {A=1, B=3, C=4} give B Changed from 2 to 3, C
  ''' Added and D Removed, while A adds nothing. With collapse the entries go directly under this
  ''' node instead of under a child named dictionaryName.
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement)(currentRoot As TRoot, previousRoot As TRoot,
                                         dictionaryName As String,
                                         currentElement As TElement,
                                         previousElement As TElement,
                                         f As Func(Of TRoot, TElement, SortedDictionary(Of String, String)),
                                         Optional collapse As Boolean = False)

    ' Proceeds only if at least one side has a non-empty dictionary. f may run up to twice per
    ' side here and once more below, so it must return the same contents on each call.
    If (currentElement IsNot Nothing AndAlso f(currentRoot, currentElement) IsNot Nothing AndAlso f(currentRoot, currentElement).Count <> 0) OrElse
       (previousElement IsNot Nothing AndAlso f(previousRoot, previousElement) IsNot Nothing AndAlso f(previousRoot, previousElement).Count <> 0) Then

      ' The named container is created even when collapse sends the entries to Me; it then stays
      ' empty and, having no changes, is left out of the indented listing.
      If Not Nodes.ContainsKey(dictionaryName) Then
        Nodes(dictionaryName) = New ChangeTree(dictionaryName,
                                               ChangeTreeNodeType.Container)
      End If

      Dim currentChangeTree As ChangeTree = If(collapse, Me, Nodes(dictionaryName))

      ' A missing element or a Nothing dictionary is treated as empty, so every key on the other
      ' side comes out as Added or Removed.
      Dim previousDictionary As SortedDictionary(Of String, String) = If(previousElement IsNot Nothing, f(previousRoot, previousElement), Nothing)
      If previousDictionary Is Nothing Then previousDictionary = New SortedDictionary(Of String, String)

      Dim currentDictionary As SortedDictionary(Of String, String) = If(currentElement IsNot Nothing, f(currentRoot, currentElement), Nothing)
      If currentDictionary Is Nothing Then currentDictionary = New SortedDictionary(Of String, String)

      ' Changed and New: Properties
      For Each keyValuePair As KeyValuePair(Of String, String) In currentDictionary
        If previousDictionary.ContainsKey(keyValuePair.Key) Then
          ' Values are compared through ValueOrEmpty. The Changed node stores the previous value
          ' as given and the new value through ValueOrEmpty.
          If previousDictionary(keyValuePair.Key).ValueOrEmpty <> currentDictionary(keyValuePair.Key).ValueOrEmpty Then currentChangeTree.IncludeChanged(keyValuePair.Key, previousDictionary(keyValuePair.Key), keyValuePair.Value.ValueOrEmpty, ChangeTreeNodeType.Property)
        Else
          currentChangeTree.IncludeNew(keyValuePair.Key, keyValuePair.Value.ValueOrEmpty, ChangeTreeNodeType.Property)
        End If
      Next

      ' Removed: Properties
      For Each previousKeyValuePair As KeyValuePair(Of String, String) In previousDictionary.Where(Function(y) currentDictionary.ContainsKey(y.Key) = False)
        ' Reached only for keys missing from the current dictionary; the old value is kept so the
        ' listing can show it after the minus sign.
        currentChangeTree.IncludeRemoved(previousKeyValuePair.Key, previousKeyValuePair.Value, ChangeTreeNodeType.Property)
      Next

    End If
  End Sub

  ''' <summary>
  ''' For elements whose children are themselves change-tree generators held in a SortedDictionary;
  ''' this overload and the Dictionary one below both pass their arguments unchanged to
  ''' InternalDictionaryCompare.
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement As IChangeTreeGenerator(Of TRoot, TElement), TChild As IChangeTreeGenerator(Of TRoot, TChild))(currentRoot As TRoot, previousRoot As TRoot,
                                                                                           containerName As String,
                                                                                           currentElement As TElement,
                                                                                           previousElement As TElement,
                                                                                           f As Func(Of TRoot,
                                                                                                        TElement,
                                                                                                        SortedDictionary(Of String, TChild)),
                                                                                           Optional collapse As Boolean = False)
    InternalDictionaryCompare(currentRoot, previousRoot, containerName, currentElement, previousElement, f, collapse)
  End Sub

  Public Sub Compare(Of TRoot, TElement As IChangeTreeGenerator(Of TRoot, TElement), TChild As IChangeTreeGenerator(Of TRoot, TChild))(currentRoot As TRoot, previousRoot As TRoot,
                                                                                           containerName As String,
                                                                                           currentElement As TElement,
                                                                                           previousElement As TElement,
                                                                                           f As Func(Of TRoot,
                                                                                                        TElement,
                                                                                                        Dictionary(Of String, TChild)),
                                                                                           Optional collapse As Boolean = False)
    InternalDictionaryCompare(currentRoot, previousRoot, containerName, currentElement, previousElement, f, collapse)
  End Sub


  ''' <summary>
  ''' All the typed overloads below funnel into this string comparison. If one side is Nothing, the
  ''' result is Added or Removed with the other side's value. If both sides are present, a Changed
  ''' node appears only when the strings from f differ, and if both are Nothing nothing is recorded.
  ''' hideValues affects only the Changed case: the old value becomes empty and the new one
  ''' "(hidden)", so the listing shows name ='(hidden)' with no was part.
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement)(currentRoot As TRoot, previousRoot As TRoot,
                                         propertyName As String,
                                         currentElement As TElement,
                                         previousElement As TElement,
                                         f As Func(Of TRoot, TElement, String),
                                         Optional hideValues As Boolean = False)

    If previousElement IsNot Nothing OrElse currentElement IsNot Nothing Then

      If previousElement Is Nothing Then
        Me.IncludeNew(propertyName, f(currentRoot, currentElement), ChangeTreeNodeType.Property)
      ElseIf currentElement Is Nothing Then
        Me.IncludeRemoved(propertyName, f(previousRoot, previousElement), ChangeTreeNodeType.Property)
      ElseIf f(previousRoot, previousElement) <> f(currentRoot, currentElement) Then
        Me.IncludeChanged(propertyName, If(hideValues, String.Empty, f(previousRoot, previousElement)), If(hideValues, "(hidden)", f(currentRoot, currentElement)), ChangeTreeNodeType.Property)
      End If

    End If


  End Sub


  ''' <summary>
  ''' For Boolean Properties
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement)(currentRoot As TRoot, previousRoot As TRoot,
                                         propertyName As String,
                                         currentElement As TElement,
                                         previousElement As TElement,
                                         f As Func(Of TRoot, TElement, Boolean),
                                         Optional hideValues As Boolean = False)

    ' Booleans become "TRUE" or "FALSE", so the string overload does the comparison; flipping
    ' False to True yields a line reading name ='TRUE' (was 'FALSE').
    Me.Compare(currentRoot, previousRoot, propertyName, currentElement, previousElement, Function(t, x) If(f(t, x), "TRUE", "FALSE"), hideValues:=hideValues)

  End Sub

  ''' <summary>
  ''' For Date Properties
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement)(currentRoot As TRoot, previousRoot As TRoot,
                                         propertyName As String,
                                         currentElement As TElement,
                                         previousElement As TElement,
                                         f As Func(Of TRoot, TElement, Date),
                                         Optional hideValues As Boolean = False)

    ' Dates are written to minute precision, so two values that differ only in seconds compare
    ' equal and produce no node. When IsADate returns False, the value becomes an empty string.
    Me.Compare(currentRoot, previousRoot, propertyName, currentElement, previousElement, Function(t, x) If(Me.IsADate(f(t, x)), String.Format("{0:yyyy-MM-dd HH:mm}", f(t, x)), String.Empty), hideValues:=hideValues)

  End Sub

  ''' <summary>
  ''' Formats the value with ToString and parses that text back with Date.TryParse under the current
  ''' culture.
  ''' </summary>
  Private Function IsADate(value As Object) As Boolean
    Dim dt As Date
    Return Date.TryParse(value.ToString, dt)
  End Function

  ''' <summary>
  ''' For integer properties
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement)(currentRoot As TRoot, previousRoot As TRoot,
                                         propertyName As String,
                                         currentElement As TElement,
                                         previousElement As TElement,
                                         f As Func(Of TRoot, TElement, Integer),
                                         Optional hideValues As Boolean = False)

    ' Integers are compared as their CStr text; for example, 7 against 12 gives a Changed node
    ' showing '12' (was '7').
    Me.Compare(currentRoot, previousRoot, propertyName, currentElement, previousElement, Function(t, x) CStr(f(t, x)), hideValues:=hideValues)

  End Sub


  ''' <summary>
  ''' Hands the work to the element's own AddToChangeTree. Only a non-Nothing current element
  ''' triggers anything: when just the previous element exists, no node is added here. The container
  ''' named propertyName is reused if present, and with collapse the element writes into this node
  ''' directly.
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement As IChangeTreeGenerator(Of TRoot, TElement))(currentRoot As TRoot, previousRoot As TRoot,
                                                                                     propertyName As String,
                                                                                     currentElement As TElement,
                                                                                     previousElement As TElement,
                                                                                     Optional collapse As Boolean = False)

    If currentElement IsNot Nothing Then

      If Not Nodes.ContainsKey(propertyName) Then Nodes(propertyName) = New ChangeTree(propertyName, ChangeTreeNodeType.Container, ChangeTreeChangeType.NoChange)

      Dim currentChangeTree As ChangeTree = If(collapse, Me, Nodes(propertyName))

      ' Both roots and the previous element, which may be Nothing, are passed along so the element
      ' can run its own Compare calls against its earlier version.
      currentElement.AddToChangeTree(currentRoot, previousRoot, currentChangeTree, previousElement)

    End If


  End Sub

  ''' <summary>
  ''' Pulls a child object out of each side with f, without calling f on a side whose element is
  ''' Nothing, then passes both children to the generator overload.
  ''' </summary>
  Public Sub Compare(Of TRoot, TElement As IChangeTreeGenerator(Of TRoot, TElement), TChild As IChangeTreeGenerator(Of TRoot, TChild))(currentRoot As TRoot, previousRoot As TRoot,
                                                                                                                                        propertyName As String,
                                                                                                                                        currentElement As TElement,
                                                                                                                                        previousElement As TElement,
                                                                                                                                        f As Func(Of TRoot, TElement, TChild),
                                                                                                                                        Optional collapse As Boolean = False)

    Dim currentChild As TChild = Nothing
    Dim previousChild As TChild = Nothing

    If currentElement IsNot Nothing Then
      currentChild = f(currentRoot, currentElement)
    End If

    If previousElement IsNot Nothing Then
      previousChild = f(previousRoot, previousElement)
    End If

    ' Resolves to the overload for IChangeTreeGenerator elements, so the current child's
    ' AddToChangeTree fills the node named propertyName.
    Me.Compare(currentRoot, previousRoot, propertyName, currentChild, previousChild, collapse)

  End Sub


#Region "AsJSON"
  Public Function AsJSON() As String

    ' Json.NET serializes the public properties, so Nodes carries the whole subtree nested inside
    ' this node.
    Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)

  End Function
#End Region

#Region "AsSummaryText"
  ''' <summary>
  ''' Counts every node in the tree by change type, this node included. For example, two Added
  ''' properties and one Changed property give "2 additions, 1 change"; the listed flag puts a comma
  ''' in front of a part only when an earlier part has already been written.
  ''' </summary>
  Public Function AsSummaryText() As String

    ' Counts
    Dim added As Integer = 0
    Dim changed As Integer = 0
    Dim removed As Integer = 0
    Dim nochange As Integer = 0
    Dim errorcount As Integer = 0
    Dim warningcount As Integer = 0

    Dim listed As Boolean = False

    ' Get Counts
    GetCounts(added, changed, removed, nochange, errorcount, warningcount)

    ' NoChange nodes are left out of this test, so a tree holding only containers and unchanged
    ' leaves reports "(No changes)".
    If added + changed + removed + errorcount + warningcount = 0 Then Return "(No changes)"

    Dim sbList As New Text.StringBuilder

    If added > 0 Then
      sbList.Append(String.Format("{0} addition{1}", added, If(added = 1, String.Empty, "s")))
      listed = True
    End If
    If changed > 0 Then
      If listed Then sbList.Append(", ")
      sbList.Append(String.Format("{0} change{1}", changed, If(changed = 1, String.Empty, "s")))
      listed = True
    End If
    If removed > 0 Then
      If listed Then sbList.Append(", ")
      sbList.Append(String.Format("{0} removal{1}", removed, If(removed = 1, String.Empty, "s")))
      listed = True
    End If
    If errorcount > 0 Then
      If listed Then sbList.Append(", ")
      sbList.Append(String.Format("{0} Error{1}", errorcount, If(errorcount = 1, String.Empty, "s")))
      listed = True
    End If
    If warningcount > 0 Then
      If listed Then sbList.Append(", ")
      sbList.Append(String.Format("{0} warning{1}", warningcount, If(warningcount = 1, String.Empty, "s")))
    End If

    Return sbList.ToString

  End Function
#End Region

#Region "AsDetailIndentedText"
  ''' <summary>
  ''' Entry point for the indented listing; the node it is called on sits at depth 0 with no leading
  ''' spaces.
  ''' </summary>
  Public Function AsDetailIndentedText() As String
    Return InternalAsDetailIndentedText(0)
  End Function

  ''' <summary>
  ''' Writes this node on one line, then its children one level deeper, and skips any subtree where
  ''' ContainsAnyChanges is False. Added lines start with +, Removed lines with -, and Changed lines
  ''' read name ='new' (was 'old'); errors and warnings show their text after [ERROR] or [WARNING].
  ''' Example: an added property Colour with value Red at depth 1 prints as two spaces followed by
  ''' +Colour='Red'.
  ''' </summary>
  Private Function InternalAsDetailIndentedText(Optional indentLevel As Integer = 0) As String

    If Me.ContainsAnyChanges Then

      Dim vsb As New Text.StringBuilder

      Select Case NodeType
        Case ChangeTreeNodeType.Container
          ' A container prints only its name, and only when it has children.
          If Nodes?.Count > 0 Then vsb.AppendLine(String.Format("{0}{1}", New String(" "c, indentLevel * IndentSpaces), Name))
        Case Else

          Select Case ChangeType
            Case ChangeTreeChangeType.Added
              vsb.Append(String.Format("{0}+{1}", New String(" "c, indentLevel * IndentSpaces), Name))
              Select Case NodeType
                ' Instances print only the marked name; any detail comes from their children,
                ' printed below.
                Case ChangeTreeNodeType.Instance
                  vsb.AppendLine()
                Case ChangeTreeNodeType.Property
                  Dim value As String = NewValue.ReplaceCRLFWithPipe
                  ' An added property with an empty value prints as a bare +name.
                  If value.IsNotEmpty Then
                    vsb.AppendLine(String.Format("='{0}'", value))
                  Else
                    vsb.AppendLine()
                  End If
                Case Else
              End Select
            Case ChangeTreeChangeType.Removed
              vsb.Append(String.Format("{0}-{1}", New String(" "c, indentLevel * IndentSpaces), Name))
              Select Case NodeType
                Case ChangeTreeNodeType.Instance
                  vsb.AppendLine()
                Case ChangeTreeNodeType.Property
                  ' A removed property with an empty previous value prints as a bare -name.
                  If PreviousValue.IsNotEmpty Then
                    Dim value As String = PreviousValue.ReplaceCRLFWithPipe
                    If value.IsNotEmpty Then
                      vsb.AppendLine(String.Format("='{0}'", value))
                    Else
                      vsb.AppendLine()
                    End If
                  Else
                    vsb.AppendLine()
                  End If
                Case Else
              End Select
            Case ChangeTreeChangeType.Changed

              ' Changed nodes are written the same way for every node type. Each value is shown
              ' only when it is not empty, so a hidden change prints name ='(hidden)' alone.
              vsb.Append(String.Format("{0}{1}", New String(" "c, indentLevel * IndentSpaces), Name))
              Dim value As String = NewValue.ReplaceCRLFWithPipe
              If value.IsNotEmpty Then vsb.Append(String.Format(" ='{0}'", value))
              If PreviousValue.IsNotEmpty Then
                value = PreviousValue.ReplaceCRLFWithPipe
                If value.IsNotEmpty Then
                  vsb.AppendLine(String.Format(" (was '{0}')", PreviousValue.ReplaceCRLFWithPipe))
                Else
                  vsb.AppendLine()
                End If
              Else
                vsb.AppendLine()
              End If
            Case ChangeTreeChangeType.[Error]
              vsb.AppendLine(String.Format("{0}[ERROR] {1}", New String(" "c, indentLevel * IndentSpaces), ErrorOrWarning))
            Case ChangeTreeChangeType.Warning
              vsb.AppendLine(String.Format("{0}[WARNING] {1}", New String(" "c, indentLevel * IndentSpaces), ErrorOrWarning))
            ' Non-container nodes without a change of their own reach this point only because a
            ' descendant changed, and print their plain name as a heading.
            Case ChangeTreeChangeType.NoChange
              vsb.AppendLine(String.Format("{0}{1}", New String(" "c, indentLevel * IndentSpaces), Name))
            Case Else
          End Select
      End Select


      ' Children always go one level deeper than this node, whether or not this node wrote a line.
      For Each changeTree As ChangeTree In Nodes?.Values
        vsb.Append(changeTree.InternalAsDetailIndentedText(indentLevel + 1))
      Next

      Return vsb.ToString

    End If

    Return String.Empty
  End Function

#End Region

  ''' <summary>
  ''' A node counts as changed if its own type is Added, Removed, Changed, Error or Warning, or,
  ''' recursively, if any descendant counts as changed; a NoChange leaf therefore never counts.
  ''' </summary>
  Public Function ContainsAnyChanges() As Boolean

    If Me.ChangeType = ChangeTreeChangeType.Added Or
       Me.ChangeType = ChangeTreeChangeType.Removed Or
       Me.ChangeType = ChangeTreeChangeType.Changed Or
       Me.ChangeType = ChangeTreeChangeType.Error Or
       Me.ChangeType = ChangeTreeChangeType.Warning Then
      Return True
    Else
      Return Me.Nodes.Any(Function(x) x.Value.ContainsAnyChanges)
    End If

  End Function

  ''' <summary>
  ''' Pre-order walk that adds this node's change type to the ByRef tallies, then recurses into each
  ''' child with the same variables, so the totals cover the whole subtree.
  ''' </summary>
  Private Sub GetCounts(ByRef added As Integer, ByRef changed As Integer, ByRef removed As Integer, ByRef nochange As Integer, ByRef errorcount As Integer, ByRef warningcount As Integer)
    Select Case Me.ChangeType
      Case ChangeTreeChangeType.Added
        added += 1
      Case ChangeTreeChangeType.Changed
        changed += 1
      Case ChangeTreeChangeType.Removed
        removed += 1
      Case ChangeTreeChangeType.NoChange
        nochange += 1
      Case ChangeTreeChangeType.[Error]
        errorcount += 1
      Case ChangeTreeChangeType.Warning
        warningcount += 1
    End Select

    For Each kvp As KeyValuePair(Of String, ChangeTree) In Me.Nodes
      kvp.Value.GetCounts(added, changed, removed, nochange, errorcount, warningcount)
    Next
  End Sub

End Class
