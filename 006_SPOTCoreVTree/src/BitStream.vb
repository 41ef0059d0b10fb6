Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.IO

''' <summary>
''' A bit buffer, written and read most significant bit first.
''' Values: the word "~" (7E 00), Length as Int32, then the bits packed in bytes.
''' </summary>
Friend Class BitStream
  Private Const HeaderSize As Integer = 6

  Private ReadOnly data As List(Of Byte)
  Private bitCount As Integer
  Private readPos As Integer

  ''' <summary>
  ''' The byte length of the data the bits stand for
  ''' </summary>
  Public Property Length As Integer

  Sub New()
    data = New List(Of Byte)
  End Sub

  Sub New(values As Byte())
    If values Is Nothing OrElse values.Length < HeaderSize OrElse values(0) <> AscW("~"c) OrElse values(1) <> 0 Then
      Throw New InvalidDataException("Not a compressed stream")
    End If

    Length = BitConverter.ToInt32(values, 2)
    data = New List(Of Byte)(New ArraySegment(Of Byte)(values, HeaderSize, values.Length - HeaderSize))
    bitCount = data.Count * 8
  End Sub

  Public ReadOnly Property WordAligned As Boolean
    Get
      Return (bitCount Mod 16) = 0
    End Get
  End Property

  Public Sub Insert(bit As Boolean)
    If (bitCount Mod 8) = 0 Then
      data.Add(0)
    End If
    If bit Then
      data(bitCount \ 8) = data(bitCount \ 8) Or CByte(128 >> (bitCount Mod 8))
    End If
    bitCount += 1
  End Sub

  ''' <summary>
  ''' Takes the next bitCount bits off the front, the first one as the most significant
  ''' </summary>
  Public Function Remove(bitCount As Integer) As Integer
    Dim result As Integer = 0

    If readPos + bitCount > Me.bitCount Then
      Throw New EndOfStreamException
    End If

    For loopVar As Integer = 1 To bitCount
      result <<= 1
      If (data(readPos \ 8) And (128 >> (readPos Mod 8))) <> 0 Then
        result = result Or 1
      End If
      readPos += 1
    Next

    Return result
  End Function

  Public ReadOnly Property Values As Byte()
    Get
      Dim result As New List(Of Byte)(HeaderSize + data.Count) From {CByte(AscW("~"c)), 0}
      result.AddRange(BitConverter.GetBytes(Length))
      result.AddRange(data)
      Return result.ToArray
    End Get
  End Property
End Class
