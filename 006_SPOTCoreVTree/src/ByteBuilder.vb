Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' A growing byte buffer; strings are appended as UTF-8, integers as one byte
''' </summary>
Friend Class ByteBuilder
  Implements IDisposable

  Private buffer As List(Of Byte)

  Sub New()
    buffer = New List(Of Byte)
  End Sub

  Sub New(data As Byte())
    buffer = If(data Is Nothing, New List(Of Byte), New List(Of Byte)(data))
  End Sub

  Public ReadOnly Property Length As Integer
    Get
      Return buffer.Count
    End Get
  End Property

  Default Public ReadOnly Property Item(index As Integer) As Byte
    Get
      Return buffer(index)
    End Get
  End Property

  Public Sub Append(value As Integer)
    buffer.Add(CByte(value))
  End Sub

  Public Sub Append(value As Byte)
    buffer.Add(value)
  End Sub

  Public Sub Append(value As Byte())
    If value IsNot Nothing Then
      buffer.AddRange(value)
    End If
  End Sub

  Public Sub Append(value As String)
    If Not String.IsNullOrEmpty(value) Then
      buffer.AddRange(Encoding.UTF8.GetBytes(value))
    End If
  End Sub

  Public Function ToByteArray() As Byte()
    Return buffer.ToArray
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    buffer.Clear()
  End Sub
End Class
