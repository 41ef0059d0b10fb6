Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml

''' <summary>
''' A tree node that holds a key, one value of any type, an ordered collection of child nodes, an
''' optional tree of attributes and a link to its parent. Typed properties convert the stored value
''' when it is read. The node also acts as its own enumerator over its children: GetEnumerator
''' resets the shared pos cursor and returns Me, so two loops over the same node at once share one
''' cursor. The node can be written to and read back from a binary form (optionally compressed and
''' encrypted) or from XML.
''' </summary>
<DataContract()> Public Class VTree
  Implements IEnumerable(Of VTree)
  Implements IEnumerator(Of VTree)
  Implements IDisposable

  ''' <summary>
  ''' GetChild and both key-based Item accessors accept only EQ; any other member makes them throw
  ''' NotSupportedException.
  ''' </summary>
  Enum CompareTypeEnum
    LE
    GE
    EQ
    LT
    GT
  End Enum

  ''' <summary>
  ''' RepositionChild and Reposition pass the ordinal unchanged for InsertBefore and add one to it
  ''' for InsertAfter before calling ReIndex.
  ''' </summary>
  Enum InsertPositionEnum
    InsertBefore
    InsertAfter
  End Enum

  ''' <summary>
  ''' Used by the obsolete Serialize and SerializeToFile. CurrentSetting resolves to the
  ''' SerializationType property, and Lexical and IndentedLexical throw NotSupportedException there.
  ''' InitVars makes Binary the default.
  ''' </summary>
  Enum SerializationTypeEnum
    Binary
    Lexical
    CurrentSetting
    XML
    IndentedXML
    IndentedLexical
    IndentedXMLNoHeader
    Compressed
  End Enum

  ''' <summary>
  ''' Friend so the serializers can read and write the key directly, bypassing the trimming and
  ''' re-keying done by the Key setter. sInternalkey is what Clear uses to find this node in its
  ''' parent; in this class it is only ever set to empty.
  ''' </summary>
  Friend sKey As String
  Friend sInternalkey As String
  ''' <summary>
  ''' The raw value; the typed getters convert it on each read, so the stored type is whatever the
  ''' last setter or deserializer put there.
  ''' </summary>
  Private v As Object
  ''' <summary>
  ''' Stays Nothing until the first Add. Count, ShortCount, MoveNext and the serializers all treat
  ''' Nothing as zero children.
  ''' </summary>
  Private children As VCollection
  ''' <summary>
  ''' Attributes are kept as the children of a separate VTree. It is created lazily by Attributes
  ''' and the AttributeValue accessors and is copied and serialized along with the node.
  ''' </summary>
  Private attrsVT As VTree
  ''' <summary>
  ''' Set by Add and the Item setters. The Key setter uses it to re-key this node in the parent's
  ''' collection, and Clear, Reposition, OrdinalPosition and FullPath also depend on it.
  ''' </summary>
  Private parentVT As VTree
  ''' <summary>
  ''' isSorted and bAllowDuplicates are handed to VCollection when the child collection is first
  ''' created, and each is stored as a flag bit in the binary control byte.
  ''' </summary>
  Private isSorted As Boolean
  Private bAllowDuplicates As Boolean
  ''' <summary>
  ''' Dirty flag for this node only. The Changed getter ORs it with the flags of all descendants.
  ''' </summary>
  Private isChanged As Boolean

  Sub New()
    InitVars()
  End Sub

  ''' <summary>
  ''' Trim is called on the argument, so a Nothing key throws here.
  ''' </summary>
  Sub New(key As String)
    InitVars()
    Me.Key = key.Trim
  End Sub

  Sub New(key As String, value As Object)
    InitVars()
    Me.Key = key.Trim
    Me.Value = value
  End Sub

  ''' <summary>
  ''' Accepts either binary or XML bytes, since Deserialize checks the leading byte. Errors come
  ''' back wrapped as "Deserialization Exception".
  ''' </summary>
  Sub New(byteStream As Byte())
    InitVars()
    Deserialize(byteStream)
  End Sub

  ''' <summary>
  ''' Shared by every constructor, and must run before any key or value is set: it leaves an
  ''' unattached node with empty key, no value, Binary serialization, unsorted children with
  ''' duplicates allowed, and the enumeration cursor at zero.
  ''' </summary>
  Private Sub InitVars()
    sKey = String.Empty
    sInternalkey = String.Empty
    v = Nothing
    children = Nothing
    attrsVT = Nothing
    parentVT = Nothing
    SerializationType = SerializationTypeEnum.Binary
    isSorted = False
    bAllowDuplicates = True
    isChanged = False
    pos = 0
  End Sub

  ''' <summary>
  ''' Uses StringValue with checkForNull True, so a DBNull value prints as empty and a byte array is
  ''' decoded as UTF-16 text.
  ''' </summary>
  Overrides Function ToString() As String
    Return StringValue
  End Function

  ''' <summary>
  ''' Use this Property to read/write the Serialized ByteArray of a VTree object
  ''' </summary>
  ''' <remarks></remarks>
  <DataMember()>
  Public Property SerializedByteArray As Byte()
    Get
      ' The data contract carries the compressed binary form with no encryption key. The setter
      ' replaces this node's whole content through Deserialize, which chooses binary or XML from
      ' the first byte.
      Return SerializeBinary(True)
    End Get
    Set(value As Byte())
      Deserialize(value)
    End Set
  End Property

  Private Function StringIsEmpty(value As String) As Boolean
    Return value Is Nothing OrElse value.Length = 0
  End Function

  Public Property Key As String
    Get
      Return sKey
    End Get
    Set(value As String)
      ' The key is trimmed before it is stored. A root node may have an empty key, but a node with
      ' a parent may not, because the parent's collection looks children up by key.
      Dim sKeyVal As String = value.Trim

      If StringIsEmpty(sKeyVal) And parentVT IsNot Nothing Then
        Throw New NullReferenceException("Cannot assign a null or empty key value to a child node")
      End If

      If value <> sKey Then
        ' The parent's collection is re-keyed before sKey changes, so lookups by the new key work
        ' as soon as the setter returns.
        If parentVT IsNot Nothing Then
          parentVT.children.ReKey(Me, sKeyVal)
        End If

        sKey = sKeyVal
        isChanged = True
      End If
    End Set
  End Property

  Public Property BooleanValue As Boolean
    Get
      If v Is Nothing Then
        Return False
      End If

      ' Dispatches on the runtime type name. Runtime names are the framework names (Int32, Int64),
      ' so Decimal, Int16 and other unlisted types fall through to False.
      Select Case v.GetType.Name
        Case "Empty"
          Return False

        Case "String"
          ' The match ignores case: "yes" and "Y" give True, while "0", "no" or any other text
          ' gives False.
          Select Case CStr(v).ToUpperInvariant
            Case "TRUE", "-1", "1", "Y", "YES"
              Return True

            Case Else
              ' nop - return false

          End Select

        Case "Byte", "Integer", "Int32", "Long", "Int64", "Single", "Double"
          Dim newValue As Double = 0
          ' Numeric values are round-tripped through their text and are True when nonzero, e.g.
          ' 2.5 gives True and 0 gives False.
          If Double.TryParse(CStr(v), newValue) Then
            If newValue <> 0 Then
              Return True
            End If
          End If

        Case "Boolean"
          Return CBool(v)
      End Select

      Return False
    End Get
    Set(value As Boolean)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property ByteValue As Byte
    Get
      Return CByte(v)
    End Get
    Set(value As Byte)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property ByteArrayValue As Byte()
    Get
      ' An empty value reads as a zero-length array rather than Nothing.
      If v Is Nothing Then
        Return New Byte() {}
      End If

      If TypeOf (v) Is Byte() Then
        Return DirectCast(v, Byte())
      End If
      If TypeOf (v) Is String Then
        ' A string value is returned as its UTF-16 code units, two bytes per character.
        ' StringValue reverses this for byte-array values.
        Return StringToBSTRToByteArray(CStr(v))
      End If

      Throw New ArrayTypeMismatchException(String.Format("Cannot map Value type {0} to Byte()", v.GetType.Name))
    End Get
    Set(value As Byte())
      v = value
      isChanged = True
    End Set
  End Property

  Public Property CharValue As Char
    Get
      Return CChar(v)
    End Get
    Set(value As Char)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property DateTimeValue As DateTime
    Get
      Return CDate(v)
    End Get
    Set(value As DateTime)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property DecimalValue As Decimal
    Get
      ' CStr of Nothing compares equal to String.Empty under Visual Basic string comparison, so
      ' both an empty value and an empty string read as 0; "12.5" reads as 12.5.
      Return If(CStr(v) = String.Empty, 0D, CDec(v))
    End Get
    Set(value As Decimal)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property DoubleValue As Double
    Get
      Return CDbl(v)
    End Get
    Set(value As Double)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property Int16Value As Int16
    Get
      Return CShort(v)
    End Get
    Set(value As Int16)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property GuidValue As Guid
    Get
      ' Guids are stored as text by the setter, so the getter accepts either a boxed Guid or a
      ' string it can parse.
      If TypeOf (v) Is Guid Then
        Return DirectCast(v, Guid)
      End If
      Return New Guid(CStr(v))
    End Get
    Set(value As Guid)
      v = value.ToString()
    End Set
  End Property

  Public Property Int32Value As Integer
    Get
      Return CInt(v)
    End Get
    Set(value As Integer)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property Int64Value As Int64
    Get
      Return CLng(v)
    End Get
    Set(value As Int64)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property IntegerValue(Optional checkForNull As Boolean = True) As Integer
    Get
      ' With checkForNull, DBNull is tested before CStr runs. Either way an empty or Nothing value
      ' reads as 0, and anything else goes through CInt, e.g. "42" gives 42.
      If checkForNull Then
        If Convert.IsDBNull(v) OrElse CStr(v) = String.Empty Then
          Return 0
        End If
      Else
        If CStr(v) = String.Empty Then
          Return 0
        End If
      End If
      Return CInt(v)
    End Get
    Set(value As Integer)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property LongValue As Int64
    Get
      ' LongValue, SByteValue and ShortValue follow the same rule: an empty or Nothing value reads
      ' as 0, and any other value goes through the matching conversion.
      Return If(CStr(v) = String.Empty, 0, CLng(v))
    End Get
    Set(value As Int64)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property SByteValue As SByte
    Get
      Return If(CStr(v) = String.Empty, 0, CSByte(v))
    End Get
    Set(value As SByte)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property ShortValue As Int16
    Get
      Return If(CStr(v) = String.Empty, 0, CShort(v))
    End Get
    Set(value As Int16)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property SingleValue As Single
    Get
      Return CSng(v)
    End Get
    Set(value As Single)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property StringValue(Optional checkForNull As Boolean = True) As String
    Get
      ' A byte-array value is decoded as UTF-16 through a temporary BSTR, the reverse of
      ' ByteArrayValue for strings. Otherwise DBNull reads as empty when checkForNull is set, and
      ' everything else goes through CStr.
      If TypeOf (v) Is Byte() Then
        Return ByteArrayToBSTRToString(CType(v, Byte()))
      End If
      If checkForNull Then
        If Convert.IsDBNull(v) Then
          Return String.Empty
        End If
        Return CStr(v)
      End If
      Return CStr(v)
    End Get
    Set(value As String)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property UInt16Value As UInt16
    Get
      Return CUShort(v)
    End Get
    Set(value As UInt16)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property UInt32Value As UInt32
    Get
      Return CUInt(v)
    End Get
    Set(value As UInt32)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property UInt64Value As UInt64
    Get
      Return CULng(v)
    End Get
    Set(value As UInt64)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property UIntegerValue As UInteger
    Get
      Return CUInt(v)
    End Get
    Set(value As UInteger)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property ULongValue As ULong
    Get
      Return CULng(v)
    End Get
    Set(value As ULong)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property UShortValue As UShort
    Get
      Return CUShort(v)
    End Get
    Set(value As UShort)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property VTreeValue As VTree
    Get
      Return DirectCast(v, VTree)
    End Get
    Set(value As VTree)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property VTreeValueNew As VTree
    Get
      ' When no value is stored, a fresh VTree is returned but not assigned to v, so changes made
      ' to it are not kept on this node.
      Return If(v Is Nothing, New VTree, DirectCast(v, VTree))
    End Get
    Set(value As VTree)
      v = value
      isChanged = True
    End Set
  End Property

  Public Property Value As Object
    Get
      Return v
    End Get
    Set(value As Object)
      v = value
      isChanged = True
    End Set
  End Property

  ''' <summary>
  ''' Picked by the obsolete Serialize and SerializeToFile when they are called with CurrentSetting.
  ''' CopyTree copies it.
  ''' </summary>
  Public Property SerializationType As SerializationTypeEnum

  ''' <summary>
  ''' Dropping the collection makes Count zero. The next Add builds a new collection using the
  ''' current Sorted and AllowDuplicates settings.
  ''' </summary>
  Public Sub RemoveChildren()
    If children IsNot Nothing Then
      children.Clear()
      children = Nothing
      isChanged = True
    End If
  End Sub

  Public Sub Clear()
    Dim i As Integer = 0

    ' Looks up this node's 1-based index in the parent by sInternalkey. The index decides below
    ' whether the key survives the clear.
    If parentVT IsNot Nothing Then
      i = parentVT.children.IndexOf(sInternalkey, 1)
    End If

    v = Nothing
    attrsVT = Nothing

    If children IsNot Nothing Then
      children.Clear()
      children = Nothing
    End If

    isSorted = False
    isChanged = False

    ' When the parent lookup found this node, the key is kept and the node is stored back into its
    ' slot. Otherwise both keys are reset to empty, which the binary reader relies on to detect
    ' "no node read". parentVT and SerializationType are left untouched.
    If i > 0 Then
      parentVT.children(i) = Me
    Else
      sKey = String.Empty
      sInternalkey = String.Empty
    End If
  End Sub

  ''' <summary>
  ''' instance picks the n-th child with an equal key, counting from 1. Any exception raised by the
  ''' lookup is swallowed and reported as Nothing, so callers cannot tell a bad argument from a
  ''' missing child.
  ''' </summary>
  Public Function GetChild(key As String, Optional compareType As CompareTypeEnum = CompareTypeEnum.EQ, Optional instance As Integer = 1) As VTree
    If compareType <> CompareTypeEnum.EQ Then
      Throw New NotSupportedException("Only 'CompareType = EQ' is supported at this time")
    End If

    Try
      If children IsNot Nothing AndAlso children.Exists(key) Then
        Return Me(key, compareType, instance)
      End If

      Return Nothing

    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Walks a path whose segments are separated by "|". Intermediate segments take the first
  ''' matching child, and only the last segment uses instance. Nothing is created along the way,
  ''' unlike Path.
  ''' </summary>
  Public Function GetNodeOnPath(path As String, Optional instance As Integer = 1) As VTree
    Dim pos As Integer
    Dim returnNode As VTree
    Dim key As String

    Dim workPath As String = path
    Dim checkpath As String = String.Empty
    Dim ch As VCollection = children

    While ch IsNot Nothing
      pos = workPath.IndexOf("|")

      ' Last segment. If it is missing, the error reports the whole path.
      If pos < 0 Then
        returnNode = ch.GetChild(workPath, instance)
        If returnNode IsNot Nothing Then
          Return returnNode
        Else
          checkpath = path
          ch = Nothing
        End If
      Else
        ' Intermediate segment. checkpath grows segment by segment, so the exception names the
        ' prefix up to the first missing node. For example, for "A|B|C" with no B under A, the
        ' message is "Path = 'A|B'".
        key = workPath.Substring(0, pos)
        returnNode = ch.GetChild(key, 1)

        If returnNode IsNot Nothing Then
          workPath = workPath.Substring(pos + 1, workPath.Length - (pos + 1))
          ch = returnNode.children
        Else
          ch = Nothing
        End If
        If Not StringIsEmpty(checkpath) Then
          checkpath &= "|"
        End If
        checkpath &= key
      End If
    End While

    ' Also reached with an empty checkpath when this node has no children at all, and when an
    ' intermediate node has no children.
    Throw New KeyNotFoundException("Path = '" & checkpath & "'")
  End Function

  ''' <summary>
  ''' Like GetNodeOnPath, but every missing segment is created with a Nothing value, so it never
  ''' throws for a missing node. Path("A|B") on an empty tree adds A, then B under A, and returns B.
  ''' An empty segment, as in "A||B", makes Add throw because the new child has no key.
  ''' </summary>
  Public Function Path(pathValue As String) As VTree
    Dim pos As Integer
    Dim schName As String
    Dim workPath As String = pathValue
    Dim localVT As VTree = Me
    Dim loopVT As VTree

    Do
      pos = workPath.IndexOf("|")

      If pos < 0 Then
        loopVT = localVT.GetChild(workPath)

        If loopVT Is Nothing Then
          loopVT = localVT.AddValue(workPath, Nothing)
        End If

        Return loopVT
      End If

      schName = workPath.Substring(0, pos)

      loopVT = localVT.GetChild(schName)
      If loopVT Is Nothing Then
        loopVT = localVT.AddValue(schName, Nothing)
      End If

      localVT = loopVT
      workPath = workPath.Substring(pos + 1, workPath.Length - (pos + 1))
    Loop

  End Function

  Public Function ChildExists(key As String, Optional instance As Integer = 1) As Boolean
    Return (GetChild(key, , instance) IsNot Nothing)
  End Function

  ''' <summary>
  ''' Only KeyNotFoundException maps to False; any other exception from the walk reaches the caller.
  ''' </summary>
  Public Function PathExists(path As String, Optional instance As Integer = 1) As Boolean
    Try
      Return (GetNodeOnPath(path, instance) IsNot Nothing)
    Catch ex As KeyNotFoundException
      Return False
    End Try
  End Function

  Public ReadOnly Property ShortCount As Short
    Get
      ' CShort throws OverflowException once there are more than 32767 children.
      Return If(children Is Nothing, 0, CShort(children.Count))
    End Get
  End Property

  Public ReadOnly Property Count As Integer
    Get
      Return If(children Is Nothing, 0, children.Count)
    End Get
  End Property

  ''' <summary>
  ''' Counts the children of the node at the path, not the nodes along it. A missing path throws
  ''' KeyNotFoundException.
  ''' </summary>
  Public Function NodeCountOnPath(path As String) As Integer
    Return GetNodeOnPath(path).Count
  End Function

  Public Sub Remove(key As String, Optional instance As Integer = 1)
    If children IsNot Nothing Then
      ' The index is taken before removing so the enumeration cursor can be adjusted. If a loop
      ' over this node stands at child 3 and child 2 is removed, pos drops to 2 and the next
      ' MoveNext lands on the child that moved into slot 3, so none is skipped.
      Dim schRecnum As Integer = children.IndexOf(key, instance)
      children.Remove(key, instance)
      If schRecnum <= pos AndAlso pos > 0 Then
        pos -= 1
      End If

      isChanged = True
    Else
      Throw New KeyNotFoundException("Path = '" & key & "'")
    End If
  End Sub

  Public Sub Remove(index As Integer)
    If children IsNot Nothing Then
      children.Remove(index)
      ' Removing the current child (index equal to pos) also steps the cursor back, so the next
      ' MoveNext visits the child that slid into the freed slot.
      If index <= pos AndAlso pos > 0 Then
        pos -= 1
      End If

      isChanged = True
    Else
      Throw New IndexOutOfRangeException
    End If
  End Sub

  Public Sub Add(child As VTree)
    If children Is Nothing Then
      children = New VCollection(isSorted, bAllowDuplicates)
    End If

    ' Checks the stored key directly. Keys set through the Key property are already trimmed.
    If StringIsEmpty(child.sKey) Then
      Throw New NullReferenceException("ChildVTree must have a key")
    End If

    ' The parent link is set before insertion, so the child can re-key itself in this collection
    ' as soon as it is added.
    child.parentVT = Me
    children.Add(child)
    isChanged = True
  End Sub

  Public Function AddValue(key As String, value As Object) As VTree
    ' Key is assigned in the initializer before Add, while the node still has no parent, so the
    ' Key setter does no re-keying. An empty key passes here and is rejected by Add.
    Dim childVT As New VTree With {
      .Key = key,
      .Value = value
    }
    Add(childVT)
    Return childVT
  End Function

  Public Property Attributes As VTree
    Get
      ' Even a read creates the attributes tree. HasAttributes and the serializers therefore test
      ' its Count rather than whether it exists.
      If attrsVT Is Nothing Then
        attrsVT = New VTree
      End If
      Return attrsVT
    End Get
    Set(value As VTree)
      attrsVT = value
      isChanged = True
    End Set
  End Property

  Public Property AttributeStringValue(index As Integer) As String
    Get
      Return CStr(AttributeValue(index))
    End Get
    Set(value As String)
      AttributeValue(index) = value
    End Set
  End Property

  Public Property AttributeGuidValue(key As String) As System.Guid
    Get
      Return New Guid(AttributeStringValue(key))
    End Get
    Set(value As Guid)
      AttributeValue(key) = value.ToString()
    End Set
  End Property

  Public Property AttributeStringValue(key As String) As String
    Get
      Return CStr(AttributeValue(key))
    End Get
    Set(value As String)
      AttributeValue(key) = value
    End Set
  End Property

  Public ReadOnly Property AttributeIntegerValue(index As Integer) As Integer
    Get
      Return CInt(AttributeValue(index))
    End Get
  End Property

  Public ReadOnly Property AttributeIntegerValue(key As String) As Integer
    Get
      Return CInt(AttributeValue(key))
    End Get
  End Property

  Public Property AttributeBooleanValue(index As Integer) As Boolean
    Get
      Return CBool(AttributeValue(index))
    End Get
    Set(value As Boolean)
      AttributeValue(index) = value
    End Set
  End Property

  Public Property AttributeBooleanValue(key As String) As Boolean
    Get
      Return CBool(AttributeValue(key))
    End Get
    Set(value As Boolean)
      AttributeValue(key) = value
    End Set
  End Property

  Public Property AttributeDecimalValue(index As Integer) As Decimal
    Get
      Return CDec(AttributeValue(index))
    End Get
    Set(value As Decimal)
      AttributeValue(index) = value
    End Set
  End Property

  Public Property AttributeDecimalValue(key As String) As Decimal
    Get
      Return CDec(AttributeValue(key))
    End Get
    Set(value As Decimal)
      AttributeValue(key) = value
    End Set
  End Property

  ''' <summary>
  ''' Positional access counts from 1, like the enumerator. With no attributes, the Item lookup
  ''' throws IndexOutOfRangeException.
  ''' </summary>
  Public Property AttributeValue(index As Integer) As Object
    Get
      If attrsVT Is Nothing Then
        attrsVT = New VTree
      End If

      Dim newVT As VTree = attrsVT.Item(index)
      Return newVT.Value
    End Get
    Set(value As Object)
      If attrsVT Is Nothing Then
        attrsVT = New VTree
      End If

      Dim newVT As VTree = attrsVT.Item(index)
      newVT.Value = value
      isChanged = True
    End Set
  End Property

  Public Property AttributeVTValue(index As Integer) As VTree
    Get
      Return CType(AttributeValue(index), VTree)
    End Get
    Set(value As VTree)
      AttributeValue(index) = value
    End Set
  End Property

  Public Property AttributeVTValue(key As String) As VTree
    Get
      Return CType(AttributeValue(key), VTree)
    End Get
    Set(value As VTree)
      AttributeValue(key) = value
    End Set
  End Property

  Public Property AttributeValue(key As String) As Object
    Get
      If attrsVT Is Nothing Then
        attrsVT = New VTree
      End If

      ' Because Path creates missing nodes, reading an attribute that does not exist adds it with
      ' a Nothing value, which makes HasAttributes True. A key containing "|" builds nested
      ' attribute nodes.
      Dim newVT As VTree = attrsVT.Path(key)
      Return newVT.Value
    End Get
    Set(value As Object)
      If attrsVT Is Nothing Then
        attrsVT = New VTree
      End If

      Dim newVT As VTree = attrsVT.Path(key)
      newVT.Value = value
      isChanged = True
    End Set
  End Property

  ''' <summary>
  ''' Indexes count from 1: MoveNext moves pos to 1 before the first Current, and it stops when pos
  ''' passes Count.
  ''' </summary>
  Default Public Property Item(index As Integer) As VTree
    Get
      If children Is Nothing Then
        Throw New IndexOutOfRangeException
      End If

      Return children.Item(index)
    End Get
    Set(value As VTree)
      If children Is Nothing Then
        Throw New IndexOutOfRangeException
      End If

      ' Replacing a child re-parents the new node but does not clear the replaced node's parent
      ' link.
      children.Item(index) = value
      value.parentVT = Me
      isChanged = True
    End Set
  End Property

  ''' <summary>
  ''' Looks up the n-th child whose key equals key; instance counts from 1. The getter and the
  ''' setter share the same checks: an empty key throws NullReferenceException, and a node with no
  ''' children throws KeyNotFoundException.
  ''' </summary>
  Default Public Property Item(key As String, Optional compareType As CompareTypeEnum = CompareTypeEnum.EQ, Optional instance As Integer = 1) As VTree
    Get
      If compareType <> CompareTypeEnum.EQ Then
        Throw New NotSupportedException("Only 'CompareType = EQ' is supported at this time")
      End If

      If StringIsEmpty(key) Then
        Throw New NullReferenceException("Cannot reference a null or empty key value")
      End If

      If children Is Nothing Then
        Throw New KeyNotFoundException("Path = '" & key & "'")
      End If

      Return children(key, instance)
    End Get
    Set(value As VTree)
      If compareType <> CompareTypeEnum.EQ Then
        Throw New NotSupportedException("Only 'CompareType = EQ' is supported at this time")
      End If

      If StringIsEmpty(key) Then
        Throw New NullReferenceException("Cannot reference a null or empty key value")
      End If

      If children Is Nothing Then
        Throw New KeyNotFoundException("Path = '" & key & "'")
      End If

      children(key, instance) = value
      value.parentVT = Me
      isChanged = True
    End Set
  End Property

  ''' <summary>
  ''' The getter returns this node itself. The setter replaces all children with deep copies of the
  ''' given tree's children, leaving this node's key, value and attributes as they are.
  ''' </summary>
  Public Property Values As VTree
    Get
      Return Me
    End Get
    Set(value As VTree)
      RemoveChildren()

      If value.children IsNot Nothing Then
        For Each nextVT As VTree In value.children
          Add(nextVT.CopyTree)
        Next
      End If
    End Set
  End Property

  ''' <summary>
  ''' Deep copy with no parent. Byte arrays and nested VTree values are duplicated. Any other value
  ''' is assigned as is, so other reference-type values end up shared between the original and the
  ''' copy.
  ''' </summary>
  Public Function CopyTree() As VTree
    Dim newVT As New VTree With {
      .sKey = sKey, .isSorted = isSorted, .bAllowDuplicates = bAllowDuplicates
    }

    If TypeOf (v) Is Byte() Then
      Dim bytes As Byte() = New Byte() {}
      Array.Resize(bytes, DirectCast(v, Byte()).Length)
      DirectCast(v, Byte()).CopyTo(bytes, 0)
      newVT.v = bytes
    ElseIf TypeOf (v) Is VTree Then
      newVT.v = DirectCast(v, VTree).CopyTree()
    Else
      newVT.v = v
    End If

    newVT.SerializationType = SerializationType
    newVT.isChanged = False

    ' Attributes and children are copied recursively. Children go through Add, so each copy gets
    ' this copy as its parent and a collection built with the copied Sorted and AllowDuplicates
    ' flags.
    If attrsVT IsNot Nothing Then
      newVT.attrsVT = attrsVT.CopyTree()
    End If

    If children IsNot Nothing Then
      For Each nextVT As VTree In children
        newVT.Add(nextVT.CopyTree)
      Next
    End If

    Return newVT
  End Function

  ''' <summary>
  ''' The getter stops at the first changed node it finds among this node and its descendants.
  ''' Changes inside the attributes tree are not looked at, although the attribute setters mark this
  ''' node itself. The setter pushes the same flag down the whole subtree, e.g. Changed = False
  ''' after saving. Both loops go through the collection rather than the node, so they leave the
  ''' enumeration cursor alone.
  ''' </summary>
  Public Property Changed As Boolean
    Get
      If isChanged Then
        Return isChanged
      End If

      If children IsNot Nothing Then
        For Each nextVT As VTree In children

          If nextVT.Changed Then
            Return True
          End If
        Next
      End If

      Return False
    End Get
    Set(value As Boolean)
      isChanged = value

      If children IsNot Nothing Then
        For Each nextVT As VTree In children

          nextVT.Changed = value
        Next
      End If
    End Set
  End Property

  Public Property AllowDuplicates As Boolean
    Get
      Return bAllowDuplicates
    End Get
    Set(value As Boolean)
      ' An existing collection is updated at once. Otherwise the flag takes effect when Add
      ' creates the collection.
      If children IsNot Nothing Then
        children.AllowDuplicates = value
      End If
      bAllowDuplicates = value
    End Set
  End Property

  Public Property Sorted As Boolean
    Get
      Return isSorted
    End Get
    Set(value As Boolean)
      isSorted = value

      If children IsNot Nothing Then
        children.Sorted = value
      End If
      ' Only turning sorting on marks the node changed.
      If value Then
        isChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Returns how many children the named child has, not how many children carry that key. A missing
  ''' child gives 0.
  ''' </summary>
  Public ReadOnly Property ChildCount(key As String) As Integer
    Get
      If GetChild(key) Is Nothing Then
        Return 0
      End If
      Return Me(key).Count
    End Get
  End Property

  Public ReadOnly Property Parent As VTree
    Get
      Return parentVT
    End Get
  End Property

  Public ReadOnly Property HasAttributes As Boolean
    Get
      If attrsVT Is Nothing Then
        Return False
      End If

      Return (attrsVT.Count > 0)
    End Get
  End Property

  Public Function FindItem(key As String) As VTree
    Return GetChild(key)
  End Function

  Public Function RepositionChild(childNode As VTree, ordinalPosition As Integer, Optional insertPosition As InsertPositionEnum = InsertPositionEnum.InsertAfter) As Integer
    If children Is Nothing Then
      Throw New ArgumentOutOfRangeException("ChildNode is not a member of this collection")
    End If

    ' ReIndex receives the 1-based target slot. Moving a child after position 3 passes 4, and
    ' moving it before position 3 passes 3.
    Return children.ReIndex(childNode, If(insertPosition = InsertPositionEnum.InsertBefore, ordinalPosition, ordinalPosition + 1))
  End Function

  Public Function Reposition(ordinalPosition As Integer, Optional insertPosition As InsertPositionEnum = InsertPositionEnum.InsertAfter) As Integer
    If parentVT Is Nothing Then
      Throw New NullReferenceException("This object has no parent, and cannot be repositioned")
    End If

    Return parentVT.children.ReIndex(Me, If(insertPosition = InsertPositionEnum.InsertBefore, ordinalPosition, ordinalPosition + 1))
  End Function

  Public Function GetChildOrdinalPosition(childNode As VTree) As Integer
    ' IndexOf returning 0 means not found, because positions start at 1.
    Dim sp As Integer = If(children Is Nothing, 0, children.IndexOf(childNode))
    If sp = 0 Then
      Throw New ArgumentOutOfRangeException("ChildNode is not a member of this collection")
    End If

    Return sp
  End Function

  Public ReadOnly Property OrdinalPosition As Integer
    Get
      If parentVT Is Nothing Then
        Throw New NullReferenceException("This object has no parent, the position cannot be determined")
      End If

      Dim sp As Integer = parentVT.children.IndexOf(Me)

      If sp = 0 Then
        Throw New IndexOutOfRangeException
      End If

      Return sp
    End Get
  End Property

  ''' <summary>
  ''' The five markup characters are replaced first. Then every character of the original text at or
  ''' below the limit (31, or 32 when spaces are included) or above 126 is replaced by a hex
  ''' reference. Tab becomes "&amp;#x09;" and "é" (233) becomes "&amp;#xE9;". Control characters
  ''' must be encoded because XMLGetValue stops reading at any character below a space.
  ''' </summary>
  Private Function XMLEncodeSpecialChars(value As String, includeSpace As Boolean) As String
    Dim result As String
    Dim encodeLimit As Integer = If(includeSpace, 32, 31)

    result = value.Replace("&", "&amp;") _
     .Replace("<", "&lt;") _
     .Replace(">", "&gt;") _
     .Replace(ChrW(39), "&apos;") _
     .Replace("""", "&quot;")

    For loopVar As Integer = 0 To value.Length - 1
      If (AscW(value.Chars(loopVar)) <= encodeLimit) Or (value.Chars(loopVar) > ChrW(126)) Then
        result = result.Replace(value.Chars(loopVar), "&#x" & String.Format("{0:X2}", AscW(value.Chars(loopVar))) & ";")
      End If
    Next

    Return result
  End Function

  Private Sub SerializeValueXML(obj As Object, ByRef type As String, ByRef value As String, typeInfo As Boolean)
    Dim bArr As Byte()
    Dim bEncoded As Boolean = False
    type = obj.GetType.Name

    ' Listed types keep their runtime name as the type and fall through to ToString after the
    ' Select, so numbers and dates follow the current culture's formatting. Byte arrays and nested
    ' trees are Base64 encoded, and any other type is written as "Object" with an empty value.
    Select Case type.ToUpperInvariant
      Case "BOOLEAN"
      Case "BYTE"
      Case "CHAR", "STRING"
      Case "DATE"
      Case "DATETIME"
      Case "DECIMAL"
      Case "DOUBLE"
      Case "INT16", "SHORT"
      Case "INT32", "INTEGER"
      Case "INT64", "LONG"
      Case "SBYTE"
      Case "SINGLE"
      Case "UINT16", "USHORT"
      Case "UINT32", "UINTEGER"
      Case "UINT64", "ULONG"
      Case "GUID"
      Case "BYTE()", "BYTE[]"

        bArr = CType(obj, Byte())
        value = Convert.ToBase64String(bArr)
        bEncoded = True
      Case Me.GetType.Name.ToUpperInvariant
        type = "VTree"
        Dim sb As New StringBuilder
        ' A nested tree is written as complete XML with a header and no indentation, then
        ' converted to UTF-8 and Base64. DeserializeNodeXML decodes it when TypeName is VTree.
        SerializeNodeXML(sb, CType(obj, VTree), 0, True, False, typeInfo)
        bArr = System.Text.Encoding.UTF8.GetBytes(sb.ToString)
        value = Convert.ToBase64String(bArr)
        bEncoded = True
      Case Else
        type = "Object"
        value = String.Empty
        bEncoded = True
    End Select

    If Not bEncoded Then
      value = obj.ToString
    End If
  End Sub

  ''' <summary>
  ''' Writes one element and recurses into its children. Only the top call passes header True.
  ''' Indentation is two spaces per level and is followed by a line break after each element. An
  ''' element with neither value nor children closes itself.
  ''' </summary>
  Private Sub SerializeNodeXML(xmlStream As StringBuilder, node As VTree, level As Integer, header As Boolean, indent As Boolean, typeInfo As Boolean)
    Dim attrString As String
    Dim hasChildren As Boolean

    Dim type As String = String.Empty
    Dim typeAttr As String = String.Empty
    Dim attrs As String = String.Empty
    Dim value As String = String.Empty

    If header Then
      xmlStream.Append("<?xml version=""1.0"" encoding=""UTF-8""?>")
      If indent Then
        xmlStream.Append(ControlChars.CrLf)
      End If
    End If

    If indent Then
      xmlStream.Append(New String(" "c, level * 2))
    End If

    If node.v IsNot Nothing Then
      SerializeValueXML(node.v, typeAttr, value, typeInfo)
      value = XMLEncodeSpecialChars(value, False)
    End If

    ' Without typeInfo no TypeName attribute is written, so on reading every value comes back as a
    ' string.
    If typeInfo Then
      If typeAttr.Length > 0 Then
        typeAttr = " TypeName=""" & XMLEncodeSpecialChars(typeAttr, False) & """"
      End If
    Else
      typeAttr = ""
    End If

    If node.attrsVT IsNot Nothing Then
      If node.attrsVT.Count > 0 Then
        ' Only the direct children of the attributes tree become XML attributes, and their types
        ' are not recorded. Nested trees are marked "~VT:" so the reader decodes them; unsupported
        ' types become empty strings.
        For Each attr As VTree In node.attrsVT
          attrString = ""

          If attr.v IsNot Nothing Then
            SerializeValueXML(attr.v, type, attrString, typeInfo)

            If type = "Object" Then
              attrString = ""
            ElseIf type = "VTree" Then
              attrString = "~VT:" & attrString
            End If
          End If
          attrs &= " " & XmlConvert.EncodeLocalName(attr.sKey) & "=""" & XMLEncodeSpecialChars(attrString, False) & """"
        Next
      End If
    End If

    If node.children IsNot Nothing AndAlso node.children.Count > 0 Then
      hasChildren = True
    Else
      hasChildren = False
    End If

    type = XmlConvert.EncodeLocalName(node.sKey)

    If node.v Is Nothing AndAlso Not hasChildren Then
      xmlStream.Append("<")
      xmlStream.Append(type)
      xmlStream.Append(typeAttr)
      xmlStream.Append(attrs)
      xmlStream.Append(" />")
    Else
      xmlStream.Append("<")
      xmlStream.Append(type)
      xmlStream.Append(typeAttr)
      xmlStream.Append(attrs)
      xmlStream.Append(">")
      xmlStream.Append(value)

      If hasChildren Then
        If indent Then
          xmlStream.Append(ControlChars.CrLf)
        End If
        For Each childNode As VTree In node.children
          SerializeNodeXML(xmlStream, childNode, level + 1, False, indent, typeInfo)
        Next
        If indent Then
          xmlStream.Append(New String(" "c, level * 2))
        End If
      End If
      xmlStream.Append("</")
      xmlStream.Append(type)
      xmlStream.Append(">")
    End If

    If indent Then
      xmlStream.Append(ControlChars.CrLf)
    End If
  End Sub

  ''' <summary>
  ''' Writes a one-byte type tag and then the payload. DeserializeValueBinary switches on the same
  ''' tags. Char, String and Guid share tag 8, so Char and Guid read back as String. Dates are
  ''' stored as OLE Automation doubles and decimals as OLE Automation currency, which keeps four
  ''' decimal places.
  ''' </summary>
  Private Sub SerializeValueBinary(binaryStream As ByteBuilder, obj As Object)
    Select Case If(obj Is Nothing, String.Empty, obj.GetType.Name.ToUpperInvariant)
      Case "BOOLEAN"
        binaryStream.Append(11)
        binaryStream.Append(CByte(If(CBool(obj), 1, 0)))

      Case "BYTE"
        binaryStream.Append(17)
        binaryStream.Append(CByte(obj))

      Case "CHAR"
        binaryStream.Append(8)
        SerializeStringBinary(binaryStream, obj.ToString)

      Case "DATE", "DATETIME"
        binaryStream.Append(7)
        binaryStream.Append(BitConverter.GetBytes(CDate(obj).ToOADate))

      Case "DECIMAL"
        binaryStream.Append(6)
        binaryStream.Append(BitConverter.GetBytes(Decimal.ToOACurrency(CType(obj, Decimal))))

      Case "DOUBLE"
        binaryStream.Append(5)
        binaryStream.Append(BitConverter.GetBytes(CDbl(obj)))

      Case "INT16", "SHORT"
        binaryStream.Append(2)
        binaryStream.Append(BitConverter.GetBytes(CShort(obj)))

      Case "INT32", "INTEGER"
        binaryStream.Append(3)
        binaryStream.Append(BitConverter.GetBytes(CInt(obj)))

      Case "INT64", "LONG"
        binaryStream.Append(20)
        binaryStream.Append(BitConverter.GetBytes(CLng(obj)))

      Case "SBYTE"
        binaryStream.Append(16)
        ' SByte is stored as its two's-complement byte, e.g. -1 becomes 255. The reader maps 255
        ' back to -1.
        binaryStream.Append(CByte(CSByte(obj) And 255))

      Case "SINGLE"
        binaryStream.Append(4)
        binaryStream.Append(BitConverter.GetBytes(CSng(obj)))

      Case "STRING", "GUID"
        binaryStream.Append(8)
        SerializeStringBinary(binaryStream, obj.ToString)

      Case "BYTE()", "BYTE[]"
        ' Byte arrays share tag 8 with strings. Their length byte lacks bit 128, which is how the
        ' reader tells the two apart.
        binaryStream.Append(8)
        SerializeDataBinary(binaryStream, CType(obj, Byte()))

      Case "UINT16", "USHORT"
        binaryStream.Append(18)
        binaryStream.Append(BitConverter.GetBytes(CUShort(obj)))
      Case "UINT32", "UINTEGER"
        binaryStream.Append(19)
        binaryStream.Append(BitConverter.GetBytes(CUInt(obj)))

      Case "UINT64", "ULONG"
        binaryStream.Append(21)
        binaryStream.Append(BitConverter.GetBytes(CULng(obj)))

      Case Me.GetType.Name.ToUpper
        ' Nested trees are written as tag 9, a marker byte 1, and then a data block holding the
        ' tree's full serialized form.
        binaryStream.Append(9)
        binaryStream.Append(1)

        Using bytes As New ByteBuilder()

          SerializeNodeBinary(bytes, CType(obj, VTree), 0, True)
          SerializeDataBinary(binaryStream, bytes.ToByteArray)
        End Using

      Case Else
        binaryStream.Append(0)

    End Select
  End Sub

  ''' <summary>
  ''' Bit 128 marks a string. Lengths below 64 (counted in UTF-8 bytes) fit in the low six bits
  ''' together with bit 64; a 10-byte key gives 128 Or 64 Or 10 = 202. Longer strings write 128
  ''' alone and then a four-byte length. An empty string writes 192 and no bytes.
  ''' </summary>
  Private Sub SerializeStringBinary(binaryStream As ByteBuilder, value As String)
    Dim ctrl As Byte = 128
    Dim len As Integer = If(Not StringIsEmpty(value), Encoding.UTF8.GetByteCount(value), 0)

    If len < 64 Then
      ctrl = ctrl Or 64
      ctrl = ctrl Or len
      binaryStream.Append(ctrl)
    Else
      binaryStream.Append(ctrl)
      binaryStream.Append(BitConverter.GetBytes(len))
    End If

    binaryStream.Append(value)
  End Sub

  ''' <summary>
  ''' Uses the same length scheme as strings but without bit 128. An empty block is followed by a
  ''' single 0 byte, which DeserializeDataBinary skips.
  ''' </summary>
  Private Sub SerializeDataBinary(binaryStream As ByteBuilder, value As Byte())
    Dim len As Integer = If(value IsNot Nothing, value.Length, 0)
    Dim ctrl As Byte = 0

    If len < 64 Then
      ctrl = ctrl Or 64
      ctrl = ctrl Or (CUInt(len) And 255)
      binaryStream.Append(ctrl)
    Else
      binaryStream.Append(ctrl)
      binaryStream.Append(BitConverter.GetBytes(len))
    End If

    If value IsNot Nothing AndAlso value.Length > 0 Then
      binaryStream.Append(value)
    Else
      binaryStream.Append(0)
    End If
  End Sub

  ''' <summary>
  ''' Layout: a leading 0 byte for a root, then a control byte, an optional attributes block, the
  ''' key, the value, and the children in order. The control byte holds the level in its low bits,
  ''' with 128 for sorted, 64 for duplicates allowed and 32 for attributes. There is no child count
  ''' or end marker: the reader knows a sibling list has ended when a control byte's level differs
  ''' from the one it expects.
  ''' </summary>
  Private Sub SerializeNodeBinary(binaryStream As ByteBuilder, node As VTree, level As Integer, pad As Boolean)
    Dim ctrl As Byte = CByte(level)

    If node.isSorted Then
      ctrl = ctrl Or 128
    End If

    If node.bAllowDuplicates Then
      ctrl = ctrl Or 64
    End If

    If (node.attrsVT IsNot Nothing) AndAlso (node.attrsVT.Count > 0) Then
      ctrl = ctrl Or 32
    End If

    If level = 0 Then
      ' Deserialize recognizes the binary format by this leading zero byte.
      binaryStream.Append(0)
    End If

    binaryStream.Append(ctrl)

    If (node.attrsVT IsNot Nothing) AndAlso (node.attrsVT.Count > 0) Then
      ' The attributes tree is serialized as a separate root, with its own leading zero and
      ' padding, and embedded as a data block.
      Dim bytes As New ByteBuilder()

      SerializeNodeBinary(bytes, node.attrsVT, 0, True)
      SerializeDataBinary(binaryStream, bytes.ToByteArray)
      bytes = Nothing
    End If

    SerializeStringBinary(binaryStream, node.sKey)
    SerializeValueBinary(binaryStream, node.v)

    If node?.children?.Count > 0 Then
      For Each nextNode As VTree In node.children
        SerializeNodeBinary(binaryStream, nextNode, level + 1, False)
      Next
    End If

    ' Pads roots to an even length so the bytes map onto whole two-byte characters when
    ' SerializeString turns them into a BSTR string. The zero pad reads as level 0, so it never
    ' matches the level expected for a child.
    If (pad) AndAlso ((binaryStream.Length And 1) = 1) Then
      binaryStream.Append(0)
    End If
  End Sub

  ''' <summary>
  ''' Returns the string's UTF-16 code units, two bytes per character. "AB" gives four bytes (41 00
  ''' 42 00 on a little-endian platform). An empty string gives an empty array.
  ''' </summary>
  Public Function StringToBSTRToByteArray(value As String) As Byte()
    Dim result As Byte() = {}
    Dim len As Integer = value.Length * 2

    If len > 0 Then
      Dim bstr As IntPtr = System.Runtime.InteropServices.Marshal.StringToBSTR(value)
      Array.Resize(result, len)

      Try
        System.Runtime.InteropServices.Marshal.Copy(bstr, result, 0, len)
      Catch ex As Exception
        ' do nothing
      End Try

      System.Runtime.InteropServices.Marshal.FreeBSTR(bstr)
    End If

    Return result
  End Function

  ''' <summary>
  ''' Builds a BSTR by hand in unmanaged memory: a four-byte byte-count prefix, the data, and two
  ''' zero terminator bytes, hence len + 6. PtrToStringBSTR reads len / 2 characters, so an odd
  ''' trailing byte is not included. Finally frees the block even after a successful return.
  ''' </summary>
  Private Function ByteArrayToBSTRToString(value As Byte()) As String
    Dim basePtr As IntPtr
    Dim ptr As IntPtr
    Dim len As Integer

    If value IsNot Nothing Then
      len = value.Length

      If len > 0 Then
        basePtr = Marshal.AllocHGlobal(len + 6)
        Marshal.Copy(BitConverter.GetBytes(len), 0, basePtr, 4)
        ptr = basePtr + 4
        Marshal.Copy(value, 0, ptr, len)
        Marshal.WriteByte(ptr, len, 0)
        Marshal.WriteByte(ptr, len + 1, 0)

        Try
          Return Marshal.PtrToStringBSTR(ptr)
        Catch ex As Exception
          ' fall back to an empty string
        Finally
          Marshal.FreeHGlobal(basePtr)
        End Try
      End If
    End If

    Return String.Empty
  End Function

  ''' <summary>
  ''' Binary modes return bytes packed two per character through a BSTR. XML modes return text
  ''' without TypeName attributes, so their values read back as strings.
  ''' </summary>
  <Obsolete()>
  Public Function Serialize(Optional serializationType As SerializationTypeEnum = SerializationTypeEnum.CurrentSetting, Optional encryptionKey As String = "") As String
    Dim sb As StringBuilder
    Dim sType As SerializationTypeEnum = serializationType

    If sType = SerializationTypeEnum.CurrentSetting Then
      sType = Me.SerializationType
    End If

    Select Case sType
      Case SerializationTypeEnum.Binary
        Dim bytes As New ByteBuilder

        SerializeNodeBinary(bytes, Me, 0, True)

        If Not StringIsEmpty(encryptionKey) Then
          bytes = SerializeEncrypt(encryptionKey, bytes)
        End If

        Return ByteArrayToBSTRToString(bytes.ToByteArray)

      Case SerializationTypeEnum.Compressed
        Dim bytes As New ByteBuilder

        SerializeNodeBinary(bytes, Me, 0, True)
        bytes = SerializeCompress(bytes)

        If Not StringIsEmpty(encryptionKey) Then
          bytes = SerializeEncrypt(encryptionKey, bytes)
        End If

        Return ByteArrayToBSTRToString(bytes.ToByteArray)

      Case SerializationTypeEnum.IndentedLexical
        Throw New NotSupportedException

      Case SerializationTypeEnum.IndentedXML

        sb = New StringBuilder
        SerializeNodeXML(sb, Me, 0, True, True, False)

        Return sb.ToString

      Case SerializationTypeEnum.IndentedXMLNoHeader
        sb = New StringBuilder
        SerializeNodeXML(sb, Me, 0, False, True, False)

        Return sb.ToString

      Case SerializationTypeEnum.Lexical
        Throw New NotSupportedException

      Case SerializationTypeEnum.XML
        sb = New StringBuilder
        SerializeNodeXML(sb, Me, 0, True, False, False)
        Return sb.ToString

      Case Else
        Throw New NotSupportedException
    End Select
  End Function

  ''' <summary>
  ''' Order matters: serialize, then compress, then encrypt. Deserialize undoes these steps in
  ''' reverse, decrypting before it looks for the compression marker.
  ''' </summary>
  Public Function SerializeString(Optional compress As Boolean = False, Optional encryptionKey As String = "") As String
    Dim bytes As New ByteBuilder

    SerializeNodeBinary(bytes, Me, 0, True)

    If compress Then
      bytes = SerializeCompress(bytes)
    End If

    If Not StringIsEmpty(encryptionKey) Then
      bytes = SerializeEncrypt(encryptionKey, bytes)
    End If

    Return ByteArrayToBSTRToString(bytes.ToByteArray)
  End Function

  ''' <summary>
  ''' Produces the same byte sequence as SerializeString, without the conversion to a string. When
  ''' fileName is given the bytes go to that file and an empty array is returned.
  ''' </summary>
  Public Function SerializeBinary(Optional compress As Boolean = False, Optional encryptionKey As String = "", Optional fileName As String = "") As Byte()
    Dim bytes As New ByteBuilder

    SerializeNodeBinary(bytes, Me, 0, True)

    If compress Then
      bytes = SerializeCompress(bytes)
    End If

    If Not StringIsEmpty(encryptionKey) Then
      bytes = SerializeEncrypt(encryptionKey, bytes)
    End If

    If StringIsEmpty(fileName) Then
      Return bytes.ToByteArray
    Else
      System.IO.File.WriteAllBytes(fileName, bytes.ToByteArray)
      Return New Byte() {}
    End If
  End Function

  ''' <summary>
  ''' Includes TypeName attributes by default, unlike the obsolete XML modes, so typed values
  ''' survive a round trip. With a file name the result is the text of WriteToFile's Boolean
  ''' ("True"), and write errors propagate.
  ''' </summary>
  Public Function SerializeXML(Optional Indent As Boolean = True, Optional TypeInfo As Boolean = True, Optional FileName As String = "") As String
    Dim sb As New StringBuilder

    SerializeNodeXML(sb, Me, 0, True, Indent, TypeInfo)

    If StringIsEmpty(FileName) Then
      Return sb.ToString()
    Else
      Return CStr(WriteToFile(FileName, sb, True))
    End If

  End Function

  ''' <summary>
  ''' Text targets go through the StringBuilder overload of WriteToFile, whose errors propagate.
  ''' Binary targets use the byte overload, which returns False on failure.
  ''' </summary>
  <Obsolete()>
  Public Function SerializeToFile(fileName As String, Optional serializationType As SerializationTypeEnum = SerializationTypeEnum.CurrentSetting, Optional encryptionkey As String = "") As Boolean
    Dim sb As StringBuilder
    Dim sType As SerializationTypeEnum = serializationType

    If sType = SerializationTypeEnum.CurrentSetting Then
      sType = Me.SerializationType
    End If

    Select Case sType
      Case SerializationTypeEnum.Binary
        Dim bytes As New ByteBuilder

        SerializeNodeBinary(bytes, Me, 0, True)

        If Not StringIsEmpty(encryptionkey) Then
          bytes = SerializeEncrypt(encryptionkey, bytes)
        End If

        Return WriteToFile(fileName, bytes)
      Case SerializationTypeEnum.Compressed
        Dim bytes As New ByteBuilder

        SerializeNodeBinary(bytes, Me, 0, True)
        bytes = SerializeCompress(bytes)

        If Not StringIsEmpty(encryptionkey) Then
          bytes = SerializeEncrypt(encryptionkey, bytes)
        End If

        Return WriteToFile(fileName, bytes)
      Case SerializationTypeEnum.IndentedLexical
        Throw New NotSupportedException

      Case SerializationTypeEnum.IndentedXML
        sb = New StringBuilder
        SerializeNodeXML(sb, Me, 0, True, True, False)
        Return WriteToFile(fileName, sb, True)

      Case SerializationTypeEnum.IndentedXMLNoHeader
        sb = New StringBuilder
        SerializeNodeXML(sb, Me, 0, False, True, False)
        Return WriteToFile(fileName, sb, True)

      Case SerializationTypeEnum.Lexical
        Throw New NotSupportedException

      Case SerializationTypeEnum.XML
        sb = New StringBuilder
        SerializeNodeXML(sb, Me, 0, True, False, False)
        Return WriteToFile(fileName, sb, True)

      Case Else
        Throw New NotSupportedException
    End Select
  End Function

  ''' <summary>
  ''' Reads the format written by SerializeStringBinary. Bit 64 selects the short form with the
  ''' length in the low six bits, otherwise a four-byte length follows. offset ends up after the
  ''' text.
  ''' </summary>
  Private Function DeserializeStringBinary(data As Byte(), ByRef offset As Integer) As String
    Dim result As String = String.Empty
    Dim len As Integer
    Dim ctrl As Byte = data(offset)

    offset += 1

    If (ctrl And 64) <> 0 Then
      len = ctrl And 63
    Else
      len = BitConverter.ToInt32(data, offset)
      offset += 4
    End If

    If len > 0 Then
      Try
        result = System.Text.Encoding.UTF8.GetString(data, offset, len)
        offset += len
      Catch ex As Exception
        Throw New Exception("DeserializeStringBinary error", ex)
      End Try

    End If

    Return result
  End Function

  ''' <summary>
  ''' A zero length also skips the single placeholder byte that SerializeDataBinary writes after an
  ''' empty block. Strings have no such byte.
  ''' </summary>
  Private Function DeserializeDataBinary(data As Byte(), ByRef offset As Integer) As Byte()
    Dim len As Integer
    Dim ctrl As Byte = data(offset)

    offset += 1

    If (ctrl And 64) <> 0 Then
      len = ctrl And 63
    Else
      len = BitConverter.ToInt32(data, offset)
      offset += 4
    End If

    If len > 0 Then
      Dim segment As New ArraySegment(Of Byte)(data, offset, len)

      offset += len

      Return segment.ToArray()
    Else
      offset += 1
    End If

    Return New Byte() {}
  End Function

  ''' <summary>
  ''' Reads a tag byte and decodes its payload, moving offset past both. Unknown tags, including 0
  ''' for an empty value, return Nothing.
  ''' </summary>
  Private Function DeserializeValueBinary(data As Byte(), ByRef offset As Integer) As Object
    Dim optype As Byte = data(offset)

    offset += 1

    Select Case optype
      Case 11
        Dim bType As Byte = data(offset)
        offset += 1
        Return (bType = 1)
      Case 6

        Dim result As Int64 = BitConverter.ToInt64(data, offset)

        offset += 8
        Return Decimal.FromOACurrency(result)
      Case 18

        Dim result As UInt16 = BitConverter.ToUInt16(data, offset)

        offset += 2
        Return result
      Case 2

        Dim result As Integer = BitConverter.ToInt16(data, offset)

        offset += 2
        Return result
      Case 5

        Dim result As Double = BitConverter.ToDouble(data, offset)

        offset += 8
        Return result
      Case 16

        Dim bType As Byte = data(offset)
        offset += 1

        Return CSByte(If(bType > 127, bType - 256, bType))
      Case 4

        Dim result As Single = BitConverter.ToSingle(data, offset)

        offset += 4
        Return result
      Case 8

        ' Peeks at the next byte without consuming it: bit 128 means a string, otherwise the
        ' payload is a byte array.
        If (data(offset) And 128) <> 0 Then
          Return DeserializeStringBinary(data, offset)
        End If

        Return DeserializeDataBinary(data, offset)
      Case 7

        Dim dubl As Double = BitConverter.ToDouble(data, offset)
        offset += 8

        Return Date.FromOADate(dubl)
      Case 3

        Dim result As Int32 = BitConverter.ToInt32(data, offset)

        offset += 4
        Return result
      Case 20

        Dim result As Int64 = BitConverter.ToInt64(data, offset)

        offset += 8
        Return result
      Case 17
        Dim bType As Byte = data(offset)
        offset += 1

        Return bType
      Case 19
        Dim result As UInt32 = BitConverter.ToUInt32(data, offset)

        offset += 4
        Return result
      Case 21
        Dim result As UInt64 = BitConverter.ToUInt64(data, offset)

        offset += 8
        Return result
      ' Marker 1 means the payload is an embedded serialized tree, decoded into a new VTree.
      ' Marker 0 means no value. Any other marker is skipped by fixed widths plus a length read
      ' from the stream, and the result is Nothing.
      Case 9
        Dim objtype As Byte = data(offset)

        If objtype = 0 Then
          offset += 1

          Return Nothing
        End If
        If objtype = 1 Then
          Dim b As Byte()
          Dim newOffset As Integer
          Dim newVT As VTree

          offset += 1
          b = DeserializeDataBinary(data, offset)
          newOffset = 0
          newVT = New VTree()

          DeserializeNodeBinary(b, newOffset, newVT, 0)
          b = Nothing

          Return newVT
        Else
          offset += 4
          offset += 2
          offset += 2
          offset += 8
          Dim objStorageControl As Byte = data(offset)
          offset += 1

          Select Case objStorageControl
            Case 0
              Return Nothing
            Case 1, 2, 3
              Dim val As UInteger = BitConverter.ToUInt32(data, offset)
              offset += 4
              offset += CInt(val)
            Case 4
              Throw New Exception("VTree Storage Type Not Supported")
          End Select
        End If

    End Select

    Return Nothing
  End Function

  ''' <summary>
  ''' Fills node from data starting at offset and leaves offset past the node and all its
  ''' descendants. On any early return the node stays cleared with an empty key, which the caller's
  ''' child loop takes as the end of the sibling list.
  ''' </summary>
  Private Sub DeserializeNodeBinary(data As Byte(), ByRef offset As Integer, node As VTree, level As Integer)
    Dim ctrl As Byte
    Dim newOffset As Integer

    node.Clear()

    If data Is Nothing OrElse offset >= data.Length Then
      Return
    End If

    If data.Length > 0 Then
      If level = 0 Then
        ' A root must start with the zero byte written by SerializeNodeBinary; anything else
        ' leaves the node empty.
        If data(0) <> 0 Then
          Return
        End If
        offset += 1
      End If

      ctrl = data(offset)

      ' Check if this node belongs to the node we are deserializing now
      If (ctrl And 31) <> level Then
        ' offset is not advanced here, so the same control byte is read again by an ancestor that
        ' expects that level.
        Return
      End If

      offset += 1

      node.isSorted = ((ctrl And 128) = 128)
      node.bAllowDuplicates = ((ctrl And 64) = 64)

      If (ctrl And 32) = 32 Then
        node.attrsVT = New VTree
        Dim buf As Byte() = DeserializeDataBinary(data, offset)
        newOffset = 0
        ' Attribute blocks of three bytes or fewer are ignored, which leaves an empty attributes
        ' tree.
        If buf.Length > 3 Then
          DeserializeNodeBinary(buf, newOffset, node.attrsVT, 0)
        End If
        buf = Nothing
      End If

      node.sKey = DeserializeStringBinary(data, offset).Trim
      node.v = DeserializeValueBinary(data, offset)

      ' A real child with an empty key gets "*", so Add accepts it and the loop below does not
      ' mistake it for the end of the list.
      If (node.sKey.Length = 0) AndAlso (level > 0) Then
        node.sKey = "*"
      End If

      ' Children are read until one comes back with an empty key. Trace for control levels
      ' 0,1,2,1: the root reads a level-1 child, which reads a level-2 child. That child's attempt
      ' at level 3 sees level 1 and stops, and so does the level-1 node's next attempt at level 2.
      ' Back in the root, the level-1 byte matches and is read as the second child.
      Do
        ' start child nodes

        Dim newnode As New VTree

        DeserializeNodeBinary(data, offset, newnode, level + 1)

        If Not StringIsEmpty(newnode.sKey) Then
          Try
            node.Add(newnode)
          Catch ex As Exception
            ' A child that Add rejects, for example when duplicates are not allowed, is dropped
            ' and reading continues.
            ctrl = 0
          End Try
        Else
          Exit Do
        End If
      Loop
    End If
  End Sub

  ''' <summary>
  ''' Decodes numeric and named character references, then XmlConvert.DecodeName reverses the
  ''' _xHHHH_ escapes added by EncodeLocalName when keys were written.
  ''' </summary>
  Private Function XMLDecodeName(value As String) As String
    Dim result As String = value
    Dim pos As Integer
    Dim len As Integer
    Dim temp As String

    Do
      ' pos is the 1-based index of "&#", so pos - 1 is the 0-based start of the reference.
      pos = result.IndexOf("&#") + 1

      If pos > 0 Then
        len = result.IndexOf(";", pos + 2) - pos
        temp = result.Substring(pos - 1, len + 1)
        result = result.Replace(temp, ChrW(CInt(temp.Replace("&#", "").Replace(";", "").Replace("x", "&h"))))
      Else
        Exit Do
      End If
    Loop

    temp = result.Replace("&quot;", """") _
           .Replace("&apos;", "'") _
           .Replace("&gt;", ">") _
           .Replace("&lt;", "<") _
           .Replace("&amp;", "&")

    temp = XmlConvert.DecodeName(temp)

    Return temp
  End Function

  Private Function XMLDecodeSpecialChars(value As String) As String
    Dim result As String = value
    Dim pos As Integer
    Dim len As Integer
    Dim substr As String = String.Empty

    Do
      pos = result.IndexOf("&#") + 1

      If pos > 0 Then
        len = result.IndexOf(";", pos + 2) - pos
        substr = result.Substring(pos - 1, len + 2)
        ' Replacing "x" with "&h" lets CInt read hex references as Visual Basic hex literals.
        ' "&#x09;" becomes "&h09", which gives 9 and a tab; decimal references such as "&#65;"
        ' parse directly.
        result = result.Replace(substr, ChrW(CInt(substr.Replace("&#", "").Replace(";", "").Replace("x", "&h"))))
      Else
        Exit Do
      End If
    Loop

    ' "&amp;" is decoded last, so an encoded "&amp;lt;" yields the text "&lt;" rather than "<".
    Return result.Replace("&quot;", """") _
     .Replace("&apos;", "'") _
     .Replace("&gt;", ">") _
     .Replace("&lt;", "<") _
     .Replace("&amp;", "&")
  End Function

  ''' <summary>
  ''' Skips a leading "&lt;?...?&gt;" declaration when offset points at it; otherwise offset is
  ''' unchanged.
  ''' </summary>
  Private Sub XMLDiscardHeader(data As String, ByRef offset As Integer)
    If (data.Length > (offset + 2)) Then
      If (data.Chars(offset)) = "<" And (data.Chars(offset + 1) = "?") Then
        While (offset < data.Length) AndAlso (data.Chars(offset) <> ">")
          offset += 1
        End While
        offset += 1
      End If
    End If
  End Sub

  Private Sub XMLEatWhiteSpace(data As String, ByRef offset As Integer, includeSpace As Boolean)
    Dim eatchar As Integer = If(includeSpace, 33, 32)

    ' Skips control characters, and spaces too when includeSpace is set. Once a control character
    ' such as a line break has been skipped, spaces are skipped as well, so indentation after a
    ' newline is removed while a value's own leading spaces are kept.
    While (offset < data.Length) AndAlso (AscW(data.Chars(offset)) < eatchar)
      If data.Chars(offset) < " "c Then
        eatchar = 33
      End If
      offset += 1
    End While
  End Sub

  ''' <summary>
  ''' Reads an element name from "&lt;". A "/" that comes first is kept, which is how closing tags
  ''' are recognized. On "=" the attribute name just read, along with the space before it, is cut
  ''' off and offset is moved back to its start. For &lt;Item Count="3"&gt; the builder holds "Item
  ''' Count"; six characters are removed, leaving "Item", and offset points at "C".
  ''' </summary>
  Private Function XMLGetKey(data As String, ByRef offset As Integer) As String
    Dim sb As New StringBuilder
    Dim pos As Integer

    If offset < data.Length Then
      If data.Chars(offset) = "<" Then
        offset += 1
        pos = offset
        While offset < data.Length
          Select Case data.Chars(offset)
            Case ">"
              Exit While
            Case " "
              pos = offset + 1
            Case "/"
              If sb.Length > 0 Then
                Exit While
              End If
            Case "="
              sb.Length -= (offset - pos) + 1
              offset = pos
              Exit While
          End Select

          sb.Append(data.Chars(offset))
          offset += 1
        End While

        XMLEatWhiteSpace(data, offset, True)

      End If
    End If

    Return XMLDecodeName(sb.ToString.Trim)
  End Function

  Private Sub XMLEndKey(data As String, ByRef offset As Integer)
    While (offset < data.Length) AndAlso (data.Chars(offset) <> ">")
      offset += 1
    End While

    offset += 1
  End Sub

  ''' <summary>
  ''' A "/" here means the element closes itself. It is consumed so that XMLEndKey can skip to the
  ''' "&gt;".
  ''' </summary>
  Private Function XMLHasNoChildren(data As String, ByRef offset As Integer) As Boolean
    If offset < data.Length Then
      If data.Chars(offset) = "/" Then
        offset += 1
        Return True
      End If
    End If

    Return False
  End Function

  Private Function XMLGetValue(data As String, ByRef offset As Integer) As String
    Dim sb As New StringBuilder

    ' Reads text up to the next "<" or control character. This is why line breaks inside values
    ' must be encoded when writing.
    While (offset < data.Length) AndAlso (data.Chars(offset) >= " ") AndAlso (data.Chars(offset) <> "<")
      sb.Append(data.Chars(offset))
      offset += 1
    End While

    Return XMLDecodeSpecialChars(sb.ToString)
  End Function

  Private Function XMLGetAttributeKey(data As String, ByRef offset As Integer) As String
    Dim sb As New StringBuilder

    ' Reads up to "=", "/" or ">". An empty result means the tag has no more attributes.
    While (offset < data.Length) AndAlso (data.Chars(offset) <> "/") AndAlso (data.Chars(offset) <> "=") AndAlso (data.Chars(offset) <> ">")
      sb.Append(data.Chars(offset))
      offset += 1
    End While

    Return XMLDecodeName(sb.ToString)
  End Function

  ''' <summary>
  ''' The quote characters toggle quoting and are not kept. Outside quotes, a space ends the value
  ''' and the following whitespace is skipped, so offset stops at the next attribute name; "/" and
  ''' "&gt;" end the value too. Given Count="3" Name="x", the result is "3" with offset at "N".
  ''' </summary>
  Private Function XMLGetAttributeValue(data As String, ByRef offset As Integer) As String
    Dim sb As New StringBuilder
    Dim inQuotes As Boolean = False

    If data.Chars(offset) = "=" Then
      offset += 1

      While (offset < data.Length)
        Select Case data.Chars(offset)
          Case """"
            inQuotes = Not inQuotes

          Case Else
            If Not inQuotes Then
              If data.Chars(offset) = " " Then
                XMLEatWhiteSpace(data, offset, True)
                Exit While
              ElseIf (data.Chars(offset) = "/") Or (data.Chars(offset) = ">") Then
                Exit While
              End If
              sb.Append(data.Chars(offset))
            Else
              sb.Append(data.Chars(offset))
            End If
        End Select

        offset += 1
      End While
    End If
    Return XMLDecodeSpecialChars(sb.ToString)
  End Function

  ''' <summary>
  ''' Parser for the element format written by SerializeNodeXML: the name, the attributes, an
  ''' optional text value and then child elements until the matching closing tag. A TypeName
  ''' attribute selects how the text is converted, and values without one are stored as strings. The
  ''' node passed in has no parent, so setting Key does not re-key anything.
  ''' </summary>
  Private Sub DeserializeNodeXML(data As String, ByRef offset As Integer, node As VTree, level As Integer)
    XMLDiscardHeader(data, offset)
    XMLEatWhiteSpace(data, offset, True)
    node.Key = XMLGetKey(data, offset)

    Dim attrName As String
    Dim attrValue As String
    Dim attrTypeName As String = "String"
    Dim typeName As String
    Dim valValue As String
    Dim origOffset As Integer
    Dim newNode As VTree
    Do
      attrName = XMLGetAttributeKey(data, offset)

      If attrName.Length = 0 Then
        Exit Do
      End If

      attrValue = XMLGetAttributeValue(data, offset)

      If attrName = "TypeName" Then
        attrTypeName = attrValue
      Else
        ' Attribute values marked "~VT:" carry a Base64, UTF-8 XML tree and are parsed into a
        ' nested VTree; all other attributes are stored as strings.
        If (attrValue.Length >= 4) AndAlso (attrValue.Substring(0, 4) = "~VT:") Then
          Dim tempNode As New VTree
          Dim newOffset As Integer = 0
          Dim bArr As Byte() = Convert.FromBase64String(attrValue.Substring(4))

          DeserializeNodeXML(System.Text.Encoding.UTF8.GetString(bArr), newOffset, tempNode, 0)
          node.AttributeVTValue(attrName) = tempNode
        Else
          node.AttributeValue(attrName) = attrValue
        End If
      End If
    Loop

    If Not XMLHasNoChildren(data, offset) Then
      XMLEndKey(data, offset)
      XMLEatWhiteSpace(data, offset, False)
      valValue = XMLGetValue(data, offset)

      If valValue.Length > 0 Then
        ' The text is converted with Visual Basic conversions that depend on the current culture,
        ' matching the ToString output of the writer on the same culture.
        Select Case attrTypeName.ToUpper
          Case "BOOLEAN"
            node.BooleanValue = CBool(valValue)

          Case "BYTE"
            node.ByteValue = CByte(valValue)

          Case "CHAR", "STRING", "GUID"
            node.StringValue() = valValue

          Case "DATE"
            node.Value = CDate(valValue)

          Case "DATETIME"
            node.DateTimeValue = CDate(valValue)

          Case "DECIMAL"
            node.DecimalValue = CDec(valValue)

          Case "DOUBLE"
            node.DoubleValue = CDbl(valValue)

          Case "INT16", "SHORT"
            node.Int16Value = CShort(valValue)

          Case "INT32", "INTEGER"
            node.Int32Value = CInt(valValue)

          Case "INT64", "LONG"
            node.Int64Value = CLng(valValue)

          Case "SBYTE"
            node.SByteValue = CSByte(valValue)

          Case "SINGLE"
            node.SingleValue = CSng(valValue)

          Case "UINT16", "USHORT"
            node.UInt16Value = CUShort(valValue)

          Case "UINT32", "UINTEGER"
            node.UInt32Value = CUInt(valValue)

          Case "UINT64", "ULONG"
            node.UInt64Value = CULng(valValue)

          Case "BYTE()", "BYTE[]"
            node.Value = Convert.FromBase64String(valValue)

          Case Me.GetType.Name.ToUpperInvariant
            Dim newVT As New VTree
            Dim offst As Integer = 0
            Dim bArr As Byte() = Convert.FromBase64String(valValue)

            DeserializeNodeXML(System.Text.Encoding.UTF8.GetString(bArr), offst, newVT, 0)
            node.Value = newVT

          Case Else
            node.Value = valValue
        End Select
      End If

      XMLEatWhiteSpace(data, offset, True)

      ' Looks ahead using a copy of offset, so a child's opening tag is not consumed before the
      ' recursive call parses it. Only "/" followed by this node's own key ends the loop, and
      ' reaching the end of the data first throws FormatException.
      While True
        If offset >= data.Length Then
          Throw New FormatException("The closing tag of " & node.Key & " is missing")
        End If

        origOffset = offset
        typeName = XMLGetKey(data, origOffset)

        If (typeName.Length >= 1) AndAlso (typeName.Chars(0) = "/") AndAlso (typeName.Substring(1) = node.Key) Then
          offset = origOffset
          XMLEndKey(data, offset)
          XMLEatWhiteSpace(data, offset, True)
          Exit While
        End If

        XMLEatWhiteSpace(data, offset, True)
        newNode = New VTree
        DeserializeNodeXML(data, offset, newNode, 0)

        node.Add(newNode)
      End While
    Else
      XMLEndKey(data, offset)
      XMLEatWhiteSpace(data, offset, True)
    End If
  End Sub

  ''' <summary>
  ''' Clears this node and refills it from bytes or a file. A leading "~" triggers decompression.
  ''' After that, a leading 0 selects binary; "&lt;" selects XML, read as UTF-16 when the second
  ''' byte is 0 ("&lt;" is 3C 00 in UTF-16LE) and as UTF-8 otherwise; and FF FE "&lt;" selects
  ''' UTF-16 with the byte-order mark skipped. Data of three bytes or fewer, or with any other first
  ''' byte, leaves the node empty. Errors are wrapped as "Deserialization Exception".
  ''' </summary>
  Public Function Deserialize(byteStream As Byte(), Optional decryptionKey As String = "", Optional fileName As String = "") As VTree
    Dim bytes As ByteBuilder = Nothing

    Clear()

    Dim offset As Integer

    Try
      If StringIsEmpty(fileName) Then
        bytes = New ByteBuilder(byteStream)
      Else
        bytes = New ByteBuilder(ReadFromFile(fileName))
      End If

      ' Decryption comes before the "~" check because SerializeString and SerializeBinary compress
      ' before they encrypt.
      If Not StringIsEmpty(decryptionKey) Then
        bytes = SerializeDecrypt(decryptionKey, bytes)
      End If

      If bytes.Length > 2 Then
        If bytes(0) = AscW("~"c) Then
          bytes = SerializeDecompress(bytes)
        End If
        If bytes(0) = 0 Then
          offset = 0
          DeserializeNodeBinary(bytes.ToByteArray, offset, Me, 0)
        ElseIf bytes(0) = AscW("<"c) Then
          Dim content As StringBuilder = New StringBuilder

          If bytes(1) = 0 Then
            content.Append(Encoding.Unicode.GetString(bytes.ToByteArray))
          Else
            content.Append(Encoding.UTF8.GetString(bytes.ToByteArray))
          End If

          offset = 0
          DeserializeNodeXML(content.ToString, offset, Me, 0)
        ElseIf (bytes(0) = 255) And (bytes(1) = 254) And (bytes(2) = AscW("<"c)) Then
          Dim content As StringBuilder = New StringBuilder

          content.Append(Encoding.Unicode.GetString(bytes.ToByteArray, 2, bytes.Length - 2))

          offset = 0
          DeserializeNodeXML(content.ToString, offset, Me, 0)
        End If
      End If

    Catch ex As Exception
      Throw New Exception("Deserialization Exception", ex)

    End Try

    If bytes IsNot Nothing Then
      bytes.Dispose()
    End If

    bytes = Nothing

    Return Me
  End Function

  ''' <summary>
  ''' Takes the string form made by SerializeString or Serialize. Each character is turned back into
  ''' two bytes, and the same format detection follows, except that there is no byte-order-mark
  ''' case.
  ''' </summary>
  Public Function Deserialize(byteStream As String, Optional decryptionKey As String = "") As VTree
    Dim bytes As ByteBuilder
    Dim offset As Integer

    Clear()

    Try
      bytes = New ByteBuilder(StringToBSTRToByteArray(byteStream))

      If Not StringIsEmpty(decryptionKey) Then
        bytes = SerializeDecrypt(decryptionKey, bytes)
      End If

      If bytes.Length > 2 Then
        If bytes(0) = AscW("~"c) Then
          bytes = SerializeDecompress(bytes)
        End If
        If bytes(0) = 0 Then
          offset = 0
          DeserializeNodeBinary(bytes.ToByteArray, offset, Me, 0)
        ElseIf bytes(0) = AscW("<"c) Then
          Dim content As StringBuilder = New StringBuilder

          If bytes(1) = 0 Then
            content.Append(Encoding.Unicode.GetString(bytes.ToByteArray))
          Else
            content.Append(Encoding.UTF8.GetString(bytes.ToByteArray))
          End If

          offset = 0
          DeserializeNodeXML(content.ToString, offset, Me, 0)
        End If
      End If

    Catch ex As Exception
      Throw New Exception("Deserialization Exception", ex)
    End Try

    Return Me
  End Function

  Public Shared Function DeserializeFromFile(fileName As String, Optional decryptionKey As String = "") As VTree
    Dim vt As New VTree

    vt.Deserialize(Nothing, decryptionKey, fileName)

    Return vt
  End Function

  Public Function DeserializeFile(fileName As String, Optional decryptionKey As String = "") As VTree
    Deserialize(Nothing, decryptionKey, fileName)

    Return Me
  End Function

  Public Shared Function DeserializeString(serializedString As String, Optional decryptionKey As String = "") As VTree
    Dim vt As New VTree

    vt.Deserialize(serializedString, decryptionKey)

    Return vt
  End Function

  ''' <summary>
  ''' Bit-level LZ coder over a sliding window of 2048 bytes. The first flag bit 1 starts a match: 4
  ''' bits of length-1 and 11 bits of offset from the window start. Flags 0,0 start a run of 2 to 16
  ''' uppercase hex digits, 4 bits each. Flags 0,1 start a literal byte in 8 bits. Entry k of
  ''' cbbit2_4 is 2^(k-1), and bits are written most significant first. Example: "ABCABC" is all hex
  ''' digits and packs into 30 bits instead of 60 as literals.
  ''' </summary>
  Private Function SerializeCompress(binaryStream As ByteBuilder) As ByteBuilder
    Dim b As New BitStream
    Dim Bin() As Byte

    Dim cplen As Integer
    Dim cppos As Integer

    Dim cbbit2_4 As Integer()

    Dim byteCount As Integer = 0
    Dim winStart As Integer
    Dim pos As Integer
    Dim i As Integer
    Dim c As Integer
    Dim t As Integer

    cbbit2_4 = New Integer() {0, 1, 2, 4, 8, 16, 32, 64, 128, 256, 512, 1024}
    b.Length = binaryStream.Length
    Bin = binaryStream.ToByteArray
    While byteCount < Bin.Length
      cplen = 0
      cppos = 0
      ' Finds the longest earlier match of at least three bytes, up to 16. cplen holds the match's
      ' start position and cppos its length. A match never reaches into the current position (pos
      ' + i < byteCount), so the decoder only copies bytes it has already produced.
      For pos = winStart To byteCount - 1
        If Bin(pos) = Bin(byteCount) Then
          i = 0
          While ((i + byteCount) < Bin.Length) AndAlso ((Bin(i + pos) = Bin(i + byteCount)) And (i < 16) And pos + i < byteCount)
            i += 1
          End While

          If ((i > 2) And ((cppos = 0) Or (cppos < i))) Then
            cplen = pos
            cppos = i

            ' 16 is the largest length 4 bits can encode. Setting pos to byteCount ends the search
            ' early.
            If i = 16 Then
              pos = byteCount
            End If
          End If
        End If
      Next

      If cplen = 0 Then

        b.Insert(False)
        pos = byteCount
        cppos = 0
        ' With no match, counts how many of the following bytes are "0"-"9" (48-57) or "A"-"F"
        ' (65-70), up to 16. Runs of two or more are packed at 4 bits a digit; a single digit is
        ' sent as a literal.
        While (pos < Bin.Length) AndAlso (cppos < 16) AndAlso (((Bin(pos) >= 48) And (Bin(pos) <= 57)) Or ((Bin(pos) >= 65) And (Bin(pos) <= 70)))
          pos += 1
          cppos += 1
        End While

        If cppos > 1 Then

          b.Insert(False)
          cppos -= 1

          c = cppos And 31
          b.Insert((c And cbbit2_4(4)) <> 0)
          b.Insert((c And cbbit2_4(3)) <> 0)
          b.Insert((c And cbbit2_4(2)) <> 0)
          b.Insert((c And cbbit2_4(1)) <> 0)

          pos = byteCount

          For i = 0 To cppos
            If Bin(pos) <= 57 Then
              c = Bin(pos) - 48
            Else
              c = Bin(pos) - 55
            End If
            b.Insert((c And cbbit2_4(4)) <> 0)
            b.Insert((c And cbbit2_4(3)) <> 0)
            b.Insert((c And cbbit2_4(2)) <> 0)
            b.Insert((c And cbbit2_4(1)) <> 0)
            pos += 1
          Next
        Else

          cppos = 0
          b.Insert(True)
          c = Bin(byteCount)

          b.Insert((c And cbbit2_4(8)) <> 0)
          b.Insert((c And cbbit2_4(7)) <> 0)
          b.Insert((c And cbbit2_4(6)) <> 0)
          b.Insert((c And cbbit2_4(5)) <> 0)
          b.Insert((c And cbbit2_4(4)) <> 0)
          b.Insert((c And cbbit2_4(3)) <> 0)
          b.Insert((c And cbbit2_4(2)) <> 0)
          b.Insert((c And cbbit2_4(1)) <> 0)
        End If
      Else
        ' Example: in "xyzxyz" the three literals are followed, at position 3, by a match at
        ' window offset 0 of length 3. It is written as flag 1, length bits 0010 and eleven zero
        ' offset bits: 16 bits instead of 30.
        b.Insert(True)
        cppos -= 1
        c = cppos And 31
        b.Insert((c And cbbit2_4(4)) <> 0)
        b.Insert((c And cbbit2_4(3)) <> 0)
        b.Insert((c And cbbit2_4(2)) <> 0)
        b.Insert((c And cbbit2_4(1)) <> 0)

        t = cplen - winStart

        b.Insert((t And cbbit2_4(11)) <> 0)
        b.Insert((t And cbbit2_4(10)) <> 0)
        b.Insert((t And cbbit2_4(9)) <> 0)
        b.Insert((t And cbbit2_4(8)) <> 0)
        b.Insert((t And cbbit2_4(7)) <> 0)
        b.Insert((t And cbbit2_4(6)) <> 0)
        b.Insert((t And cbbit2_4(5)) <> 0)
        b.Insert((t And cbbit2_4(4)) <> 0)
        b.Insert((t And cbbit2_4(3)) <> 0)
        b.Insert((t And cbbit2_4(2)) <> 0)
        b.Insert((t And cbbit2_4(1)) <> 0)
      End If

      ' cppos now holds how many input bytes the token covers: 1 for a literal, the run length for
      ' hex, the match length for a match.
      cppos += 1
      byteCount += cppos

      ' The window slides once more than 2047 bytes have been consumed. The decoder tracks its
      ' window start the same way from its output length.
      If byteCount > 2047 Then
        winStart = byteCount - 2048
      End If
    End While

    ' Each padding group has the shape of a literal-zero token: flag 0, flag 1, then eight zero
    ' bits.
    While Not b.WordAligned
      b.Insert(False)
      b.Insert(True)
      b.Insert(False)
      b.Insert(False)
      b.Insert(False)
      b.Insert(False)
      b.Insert(False)
      b.Insert(False)
      b.Insert(False)
      b.Insert(False)
    End While

    Return New ByteBuilder(b.Values)
  End Function

  ''' <summary>
  ''' Reverses SerializeCompress. Flags 0,0 expand a hex run back into ASCII digits, 0,1 read a
  ''' literal byte, and 1 copies length bytes from window start plus offset, one at a time.
  ''' </summary>
  Private Function SerializeDecompress(binaryStream As ByteBuilder) As ByteBuilder
    Dim outBytes As New ByteBuilder
    Dim inBytes As New BitStream(binaryStream.ToByteArray)

    Dim cplen As Integer
    Dim c As Integer
    Dim inb As Integer
    Dim pos As Integer

    Dim Bits As Integer = inBytes.Length

    While (outBytes.Length) < Bits
      If inBytes.Remove(1) = 0 Then
        If inBytes.Remove(1) = 0 Then

          cplen = (inBytes.Remove(4) + 1)

          While cplen > 0
            c = inBytes.Remove(4)
            If c < 10 Then
              outBytes.Append(CByte(c + 48))
            Else
              outBytes.Append(CByte(c + 55))
            End If

            cplen -= 1
          End While
        Else

          outBytes.Append(CByte(inBytes.Remove(8)))
        End If
      Else

        cplen = (inBytes.Remove(4) + 1)
        inb = inBytes.Remove(11)

        While cplen > 0
          outBytes.Append(outBytes(pos + inb))

          inb += 1
          cplen -= 1
        End While
      End If

      If outBytes.Length > 2047 Then
        pos = outBytes.Length - 2048
      End If
    End While

    Return outBytes
  End Function

  ''' <summary>
  ''' The whole stream is run through a DES object in encryption mode. SerializeDecrypt does the
  ''' same in decryption mode with the same key.
  ''' </summary>
  Private Function SerializeEncrypt(key As String, binaryStream As ByteBuilder) As ByteBuilder
    Dim cipher As New DES(key, DES.CipherMode.ENCRYPTION)
    Return cipher.Process(binaryStream)
  End Function

  Private Function SerializeDecrypt(key As String, binaryStream As ByteBuilder) As ByteBuilder
    Dim cipher As New DES(key, DES.CipherMode.DECRYPTION)
    Return cipher.Process(binaryStream)
  End Function

  ''' <summary>
  ''' A missing or unreadable file yields Nothing instead of an exception.
  ''' </summary>
  Private Function ReadFromFile(fileName As String) As Byte()
    Try
      Return System.IO.File.ReadAllBytes(fileName)
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  Private Function WriteToFile(fileName As String, data As StringBuilder, unicode As Boolean) As Boolean

    Try
      System.IO.File.WriteAllText(fileName, data.ToString)
      Return True
    Finally

    End Try
  End Function

  Private Function WriteToFile(fileName As String, data As ByteBuilder) As Boolean
    Try
      System.IO.File.WriteAllBytes(fileName, data.ToByteArray)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Joins the keys from the top node's child down to this node with "|", leaving out the root's
  ''' own key. For root → A → B, B gives "A|B", which GetNodeOnPath on the root accepts.
  ''' </summary>
  Public ReadOnly Property FullPath As String
    Get
      If parentVT Is Nothing Then
        Return String.Empty
      End If

      Dim result As String = parentVT.FullPath

      If Not StringIsEmpty(result) Then
        result &= "|"
      End If

      Return result & sKey
    End Get
  End Property

  ''' <summary>
  ''' Compares the node's StringValue with the text. A Nothing node equals Nothing or an empty
  ''' string. The other three operators are all built on this one.
  ''' </summary>
  Public Shared Operator =(value As String, vt As VTree) As Boolean
    If vt Is Nothing Then
      Return String.IsNullOrEmpty(value)
    Else
      Return vt.StringValue() = value
    End If
  End Operator

  Public Shared Operator <>(value As String, vt As VTree) As Boolean
    Return Not (value = vt)
  End Operator

  Public Shared Operator =(vt As VTree, value As String) As Boolean
    Return value = vt
  End Operator

  Public Shared Operator <>(vt As VTree, value As String) As Boolean
    Return Not (value = vt)
  End Operator

  ''' <summary>
  ''' One enumeration cursor per node, shared by every loop over that node. Remove adjusts it, so
  ''' removing children while looping over the same node does not skip entries.
  ''' </summary>
  Private pos As Integer

  ''' <summary>
  ''' The node returns itself as the enumerator, so two For Each loops over the same node at once
  ''' share one cursor. Loops inside this class go over the collection instead, which leaves the
  ''' cursor alone.
  ''' </summary>
  Public Function GetEnumerator() As IEnumerator(Of VTree) Implements IEnumerable(Of VTree).GetEnumerator
    pos = 0
    Return Me
  End Function

  Public ReadOnly Property Current As VTree Implements IEnumerator(Of VTree).Current
    Get
      Return children(pos)
    End Get
  End Property

  ''' <summary>
  ''' The count is read on every step, so children added during a loop are still visited.
  ''' </summary>
  Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
    Dim cnt As Integer = If(children Is Nothing, 0, children.Count)

    pos += 1

    Return pos <= cnt
  End Function

  Public Sub Reset() Implements IEnumerator.Reset
    pos = 0
  End Sub

  Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
    Return GetEnumerator()
  End Function

  Private ReadOnly Property IEnumerator_Current As Object Implements IEnumerator.Current
    Get
      Return Current
    End Get
  End Property

#Region "IDisposable Support"
  ''' <summary>
  ''' For Each disposes its enumerator, which here is the node itself, so Dispose must not release
  ''' anything the node still uses.
  ''' </summary>
  Private disposedValue As Boolean

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not disposedValue Then
      If disposing Then
      End If
    End If
    disposedValue = True
  End Sub

  Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
