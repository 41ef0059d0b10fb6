Option Explicit On

Imports System
Imports SPOT.Core.VTree

' Builds a small VTree, writes it in each SerializationTypeEnum form, reads each back and prints it.
Module Program
  Sub Main()
    Dim tree As New VTree("order")
    tree.AttributeValue("id") = "A-17"
    tree.AddValue("customer", "Jane Roe")
    tree.AddValue("total", 42.5)
    tree.AddValue("paid", True)
    Dim items As VTree = tree.AddValue("items", Nothing)
    items.AddValue("item", "coffee")
    items.AddValue("item", "bagel")

    Dim expected As String = Text(tree)
    Console.WriteLine(expected)

#Disable Warning BC40008 ' Serialize is marked obsolete, but it is the one call that takes a SerializationTypeEnum
    For Each type As VTree.SerializationTypeEnum In [Enum].GetValues(GetType(VTree.SerializationTypeEnum))
      Console.Write(type.ToString & ": ")
      Dim serialized As String
      Try
        serialized = tree.Serialize(type)
      Catch ex As NotSupportedException
        Console.WriteLine("not supported by VTree")
        Continue For
      End Try

      Dim readBack As VTree = VTree.DeserializeString(serialized)
      Dim actual As String = Text(readBack)
      Console.WriteLine(serialized.Length & " chars, reads back equal: " & (actual = expected))
      Console.Write(actual)
    Next
#Enable Warning BC40008
  End Sub

  ' one line a node: indent, key, attributes, value
  Private Function Text(node As VTree, Optional level As Integer = 0) As String
    Dim result As String = New String(" "c, level * 2) & node.Key
    If node.HasAttributes Then
      For Each attr As VTree In node.Attributes
        result &= " [" & attr.Key & "=" & attr.StringValue & "]"
      Next
    End If
    If node.Value IsNot Nothing Then
      result &= " = " & node.StringValue
    End If
    result &= Environment.NewLine
    For Each child As VTree In node
      result &= Text(child, level + 1)
    Next
    Return result
  End Function
End Module
