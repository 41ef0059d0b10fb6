''' <summary>
''' Attribute carrying one integer length limit; the constructor always replaces the field's -1
''' initializer with the given value.
''' </summary>
Public Class MaxLengthAttribute
	Inherits Attribute

	Public MaxLength As Integer = -1
	Public Sub New(maxLength As Integer)
		MyBase.New()
		Me.MaxLength = maxLength
	End Sub

End Class
