' Attribute for any target carrying one Boolean flag, set by its constructor.
Imports System

<AttributeUsage(AttributeTargets.All)>
Public Class HiddenComponentAttribute
    Inherits Attribute

    Public Property IsHidden As Boolean

    Public Sub New(value As Boolean)
        Me.IsHidden = value
    End Sub
End Class
