Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports SPOT.Core.VTree
Imports Xunit

Public Class VTreeTests

  Private Shared Function Sample() As VTree
    ' a name outside Latin-1, which the XML forms carry as written
    Dim tree As New VTree("заказ")
    tree.AttributeValue("id") = "A-17"
    tree.AddValue("customer", "Zoë Müller & Co <€>")
    tree.AddValue("count", 3)
    tree.AddValue("paid", True)
    Dim items As VTree = tree.AddValue("items", Nothing)
    items.AddValue("item", "coffee")
    items.AddValue("item", "bagel")
    Return tree
  End Function

  ' keys, attributes and values (as text) of a tree, depth first
  Private Shared Function Dump(node As VTree) As String
    Dim result As String = node.Key
    If node.HasAttributes Then
      For Each attr As VTree In node.Attributes
        result &= "[" & attr.Key & "=" & attr.StringValue & "]"
      Next
    End If
    If TypeOf node.Value Is VTree Then
      result &= "={" & Dump(node.VTreeValue) & "}"
    ElseIf node.Value IsNot Nothing Then
      result &= "=" & node.StringValue
    End If
    Return result & "(" & String.Join(",", node.Select(Function(child) Dump(child))) & ")"
  End Function

  Private Shared Function Keys(node As VTree) As String
    Return String.Join(",", node.Select(Function(child) child.Key))
  End Function

  <Fact>
  Public Sub BuildAndQueryTree()
    Dim tree As VTree = Sample()
    tree.Path("ship|address|city").StringValue = "Oslo"

    Assert.Equal(5, tree.Count)
    Assert.Equal("customer,count,paid,items,ship", Keys(tree))
    Assert.Equal("Zoë Müller & Co <€>", tree("customer").StringValue)
    Assert.Equal(3, tree(2).IntegerValue)
    Assert.True(tree("paid").BooleanValue)
    Assert.Equal("bagel", tree("items")("item", , 2).StringValue)
    Assert.Equal("Oslo", tree.GetNodeOnPath("ship|address|city").StringValue)
    Assert.Equal("ship|address|city", tree.GetNodeOnPath("ship|address|city").FullPath)
    Assert.Equal("bagel", tree.GetNodeOnPath("items|item", 2).StringValue)
    Assert.Equal(2, tree.NodeCountOnPath("items"))
    Assert.Same(tree("ship")("address"), tree.Path("ship|address"))
    Assert.True(tree.PathExists("ship|address"))
    Assert.False(tree.PathExists("ship|city"))
    Assert.True(tree.ChildExists("items"))
    Assert.False(tree.ChildExists("item"))
    Assert.Null(tree.GetChild("missing"))
    Assert.Equal("A-17", tree.AttributeStringValue("id"))
    Assert.True("Zoë Müller & Co <€>" = tree("customer"))

    Dim copy As VTree = tree.CopyTree
    copy("items")(1).StringValue = "tea"
    Assert.Equal("coffee", tree("items")(1).StringValue)
    Assert.Equal(Dump(tree).Replace("coffee", "tea"), Dump(copy))
  End Sub

  <Fact>
  Public Sub InsertMoveAndRemoveChildren()
    Dim tree As New VTree("root")
    For Each key As String In {"a", "b", "c", "d"}
      tree.AddValue(key, key.ToUpper)
    Next

    Assert.Equal(3, tree.RepositionChild(tree("a"), 3))
    Assert.Equal("b,c,a,d", Keys(tree))
    Assert.Equal(1, tree("d").Reposition(1, VTree.InsertPositionEnum.InsertBefore))
    Assert.Equal("d,b,c,a", Keys(tree))
    Assert.Equal(4, tree("d").Reposition(4))
    Assert.Equal("b,c,a,d", Keys(tree))
    Assert.Equal(3, tree("a").OrdinalPosition)
    Assert.Equal(2, tree.GetChildOrdinalPosition(tree("c")))

    tree("c").Key = "x"
    Assert.Equal("b,x,a,d", Keys(tree))
    Assert.Equal("C", tree("x").StringValue)

    tree(2) = New VTree("y", "Y")
    Assert.Equal("b,y,a,d", Keys(tree))
    Assert.Same(tree, tree("y").Parent)

    tree("a").Clear()
    Assert.Equal("b,y,a,d", Keys(tree))
    Assert.Null(tree("a").Value)

    tree.Remove("y")
    tree.Remove(1)
    Assert.Equal("a,d", Keys(tree))
    tree.RemoveChildren()
    Assert.Equal(0, tree.Count)
  End Sub

  <Fact>
  Public Sub RemovingWhileEnumeratingVisitsEveryChild()
    Dim tree As New VTree("root")
    For Each key As String In {"a", "b", "c", "d"}
      tree.AddValue(key, Nothing)
    Next

    Dim seen As New List(Of String)
    For Each child As VTree In tree
      seen.Add(child.Key)
      If child.Key = "b" Then tree.Remove("b")
      If child.Key = "c" Then tree.Remove(2)
    Next

    Assert.Equal("a,b,c,d", String.Join(",", seen))
    Assert.Equal("a,d", Keys(tree))
  End Sub

  <Fact>
  Public Sub SortingAndDuplicateKeys()
    Dim tree As New VTree("root")
    tree.AddValue("c", 1)
    tree.AddValue("a", 2)
    tree.Sorted = True
    Assert.Equal("a,c", Keys(tree))
    tree.AddValue("b", 3)
    tree.AddValue("a", 4)
    Assert.Equal("a,a,b,c", Keys(tree))
    Assert.Equal(4, tree("a", , 2).IntegerValue)
    tree("a", , 2).Clear()
    Assert.Equal("a,a,b,c", Keys(tree))
    Assert.Equal(2, tree("a").IntegerValue)
    tree("a", , 2).Value = 4
    tree("a", , 2).Key = "d"
    Assert.Equal("a,b,c,d", Keys(tree))

    tree.AllowDuplicates = False
    Assert.Throws(Of ArgumentException)(Sub() tree.AddValue("b", 5))
    Assert.Throws(Of ArgumentException)(Sub() tree("a").Key = "b")
    Assert.Equal("a,b,c,d", Keys(tree))

    Dim copy As VTree = tree.CopyTree
    copy.AddValue("bb", 6)
    Assert.Equal("a,b,bb,c,d", Keys(copy))
    Assert.Throws(Of ArgumentException)(Sub() copy.AddValue("b", 7))
  End Sub

  <Theory>
  <InlineData(VTree.SerializationTypeEnum.Binary)>
  <InlineData(VTree.SerializationTypeEnum.CurrentSetting)>
  <InlineData(VTree.SerializationTypeEnum.XML)>
  <InlineData(VTree.SerializationTypeEnum.IndentedXML)>
  <InlineData(VTree.SerializationTypeEnum.IndentedXMLNoHeader)>
  <InlineData(VTree.SerializationTypeEnum.Compressed)>
  Public Sub SerializeRoundTrip(type As VTree.SerializationTypeEnum)
    Dim tree As VTree = Sample()
#Disable Warning BC40008
    Dim readBack As VTree = VTree.DeserializeString(tree.Serialize(type))
#Enable Warning BC40008

    Assert.Equal(Dump(tree), Dump(readBack))
  End Sub

  <Fact>
  Public Sub LexicalFormsAreNotSupported()
#Disable Warning BC40008
    Assert.Throws(Of NotSupportedException)(Function() Sample().Serialize(VTree.SerializationTypeEnum.Lexical))
    Assert.Throws(Of NotSupportedException)(Function() Sample().Serialize(VTree.SerializationTypeEnum.IndentedLexical))
#Enable Warning BC40008
  End Sub

  <Fact>
  Public Sub BinaryRoundTripKeepsTypesAndFlags()
    Dim tree As VTree = Sample()
    tree.AddValue("when", New DateTime(2020, 5, 17, 8, 30, 0))
    tree.AddValue("price", 12.25D)
    tree.AddValue("blob", New Byte() {1, 2, 3, 0, 255})
    tree.AddValue("long", New String("x"c, 100))
    tree.AddValue("signed", CSByte(-100))
    tree.AddValue("nested", Sample())
    Dim strict As VTree = tree.AddValue("strict", Nothing)
    strict.AllowDuplicates = False
    strict.Sorted = True

    Dim readBack As New VTree(tree.SerializeBinary)

    Assert.Equal(Dump(tree), Dump(readBack))
    Assert.IsType(Of Integer)(readBack("count").Value)
    Assert.IsType(Of Boolean)(readBack("paid").Value)
    Assert.Equal(tree("when").DateTimeValue, readBack("when").DateTimeValue)
    Assert.Equal(Of Object)(12.25D, readBack("price").Value)
    Assert.Equal(New Byte() {1, 2, 3, 0, 255}, readBack("blob").ByteArrayValue)
    Assert.Equal(Of Object)(CSByte(-100), readBack("signed").Value)
    Dim id As Guid = Guid.NewGuid
    Assert.Equal(id.ToString, New VTree(New VTree("id", id).SerializeBinary).StringValue)
    Assert.Equal(Dump(Sample()), Dump(readBack("nested").VTreeValue))
    Assert.True(readBack("strict").Sorted)
    Assert.False(readBack("strict").AllowDuplicates)
    Assert.True(readBack.AllowDuplicates)

    Dim xml As VTree = VTree.DeserializeString(tree.SerializeXML(True, True))
    Assert.Equal(Dump(tree), Dump(xml))
    Assert.IsType(Of Integer)(xml("count").Value)
    Assert.Equal(Dump(Sample()), Dump(xml("nested").VTreeValue))
  End Sub

  <Fact>
  Public Sub CompressRoundTrip()
    Dim tree As New VTree("log")
    For loopVar As Integer = 1 To 200
      tree.AddValue("entry", "event " & loopVar & " 0F3A" & loopVar.ToString("X4") & " status ok")
    Next

    Dim plain As Byte() = tree.SerializeBinary
    Dim packed As Byte() = tree.SerializeBinary(compress:=True)

    Assert.True(plain.Length > 4096)
    Assert.True(packed.Length < plain.Length \ 2)
    Assert.Equal(AscW("~"c), CInt(packed(0)))
    Assert.Equal(Dump(tree), Dump(New VTree(packed)))
    Assert.Equal(Dump(tree), Dump(VTree.DeserializeString(tree.SerializeString(True))))

    ' a binary form that ends in hex-digit bytes
    Dim price As New VTree("price", "42")
    Assert.Equal(Dump(price), Dump(New VTree(price.SerializeBinary(True))))
  End Sub

  <Fact>
  Public Sub EncryptDecryptWithRightAndWrongKey()
    Dim tree As VTree = Sample()
    Dim plain As Byte() = tree.SerializeBinary
    Dim sealedBytes As Byte() = tree.SerializeBinary(True, "s3cret")

    Assert.Equal(sealedBytes, tree.SerializeBinary(True, "s3cret"))
    Assert.NotEqual(plain, tree.SerializeBinary(False, "s3cret"))
    Assert.Equal(Dump(tree), Dump(New VTree().Deserialize(sealedBytes, "s3cret")))
    Assert.Equal(Dump(tree), Dump(VTree.DeserializeString(tree.SerializeString(False, "s3cret"), "s3cret")))

    Assert.Throws(Of Exception)(Function() New VTree().Deserialize(sealedBytes, "guess"))
    Assert.Throws(Of Exception)(Function() VTree.DeserializeString(tree.SerializeString(False, "s3cret"), "guess"))
  End Sub

  <Fact>
  Public Sub SerializeToFileAndBack()
    Dim fileName As String = IO.Path.GetTempFileName
    Try
      Dim tree As VTree = Sample()
      tree.SerializeBinary(True, "k", fileName)
      Assert.Equal(Dump(tree), Dump(VTree.DeserializeFromFile(fileName, "k")))
      tree.SerializeXML(True, True, fileName)
      Assert.Equal(Dump(tree), Dump(New VTree().DeserializeFile(fileName)))
      IO.File.WriteAllText(fileName, tree.SerializeXML, Text.Encoding.Unicode)
      Assert.Equal(Dump(tree), Dump(New VTree().DeserializeFile(fileName)))
      Assert.Equal(Dump(tree), Dump(New VTree().Deserialize(Text.Encoding.Unicode.GetBytes(tree.SerializeXML))))
      ' UTF-8 bytes carried two to a character of a string
      Dim utf8 As Byte() = Text.Encoding.UTF8.GetBytes(tree.SerializeXML & " ")
      Assert.Equal(Dump(tree), Dump(VTree.DeserializeString(Text.Encoding.Unicode.GetString(utf8, 0, utf8.Length And Not 1))))
      ' a file that cannot be written
      Assert.Throws(Of IO.DirectoryNotFoundException)(Function() tree.SerializeBinary(False, "", IO.Path.Combine(fileName & ".missing", "tree.bin")))
    Finally
      IO.File.Delete(fileName)
    End Try
  End Sub

  <Fact>
  Public Sub ChecksOnKeysIndexesAndPositions()
    Dim tree As New VTree("root")
    Dim leaf As VTree = tree.AddValue("leaf", 1)

    Assert.Throws(Of NotSupportedException)(Function() tree.GetChild("leaf", VTree.CompareTypeEnum.GE))
    Assert.Throws(Of NotSupportedException)(Function() tree("leaf", VTree.CompareTypeEnum.LT))
    Assert.Throws(Of NullReferenceException)(Function() tree(""))
    Assert.Throws(Of KeyNotFoundException)(Function() leaf("x"))
    Assert.Throws(Of KeyNotFoundException)(Function() tree.GetNodeOnPath("leaf|x"))
    Assert.Throws(Of IndexOutOfRangeException)(Function() leaf(1))
    Assert.Throws(Of NullReferenceException)(Sub() tree.Add(New VTree))
    Assert.Throws(Of NullReferenceException)(Sub() leaf.Key = " ")
    Assert.Throws(Of KeyNotFoundException)(Sub() leaf.Remove("x"))
    Assert.Throws(Of IndexOutOfRangeException)(Sub() leaf.Remove(1))
    Assert.Throws(Of NullReferenceException)(Function() tree.Reposition(1))
    Assert.Throws(Of NullReferenceException)(Function() tree.OrdinalPosition)
    Assert.Throws(Of ArgumentOutOfRangeException)(Function() leaf.RepositionChild(tree, 1))
    Assert.Throws(Of ArgumentOutOfRangeException)(Function() tree.GetChildOrdinalPosition(New VTree("x")))
    Assert.Equal("leaf", Keys(tree))
  End Sub

  <Fact>
  Public Sub UnknownInputGivesAnEmptyTreeAndBrokenInputAnError()
    Dim tree As VTree = Sample()
    tree.Deserialize(New Byte() {7, 7, 7, 7})
    Assert.Equal("()", Dump(tree))
    Assert.Throws(Of Exception)(Function() New VTree(New Byte() {AscW("~"c), 0, 200, 0, 0, 0, 1}))

    ' cut short
    Dim binary As Byte() = Sample().SerializeBinary
    Assert.Throws(Of Exception)(Function() New VTree().Deserialize(binary.Take(binary.Length - 9).ToArray))
    Dim xml As String = Sample().SerializeXML(False)
    Assert.Throws(Of Exception)(Function() VTree.DeserializeString(xml.Substring(0, xml.LastIndexOf("</"))))
  End Sub
End Class
