''' <summary>
''' Defines a color metastore property that stores the color as one Int32 with alpha, red, green and
''' blue packed into its four bytes, high to low. Both constructors assign ColorToDisplay, which
''' unpacks the channels through IntegerToColor and shows them in hex and decimal.
''' </summary>
Public Class ColorProperty
  Inherits MetaStoreProperty(Of Int32)

  Private Shared NodeTypeInfo As New MetaStoreNodeType("{8AD124CC-1479-4A68-A233-1F9683D6D675}", "Color Property", HasValues.HasValues, False, "", ValueEditMode.UseCustomEditor)
  Public Overrides ReadOnly Property NodeType As MetaStoreNodeType = NodeTypeInfo

  Public Overrides Property ElementToDisplayConverter As ElementToDisplayConverter(Of Int32)

  ''' <summary>
  ''' Leaves no root value set. MetaStoreContainer.Initialize creates missing members with this.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Me.ElementToDisplayConverter = AddressOf ColorToDisplay
  End Sub

  Public Sub New(ByVal rootValue As DALTETECColor, Optional ByVal caption As String = "", Optional isRequired As Boolean = False)
    MyBase.New(CInt(rootValue), caption, Nothing, "", PropertyTarget.All, isRequired)
    Me.ElementToDisplayConverter = AddressOf ColorToDisplay
  End Sub

  Private Shared Function ColorToDisplay(v As Int32) As String
    Dim c = IntegerToColor(v)
    ' For example, &H80FF0000 unpacks to A=128, R=255, G=0, B=0 and shows "#80FF0000
    ' (128,255,0,0)".
    Return $"#{c.A:X2}{c.R:X2}{c.G:X2}{c.B:X2} ({c.A},{c.R},{c.G},{c.B})"
  End Function

  Private Shared Function ColorToInteger(color As ColorValue) As Integer
    ' Alpha fills the top byte, so any alpha of 128 or more gives a negative Int32.
    Return (color.A << 24) Or (color.R << 16) Or (color.G << 8) Or color.B
  End Function

  ''' <summary>
  ''' Masking with &amp;HFF after each shift keeps every channel within 0 to 255, even though the
  ''' shift of a negative input carries the sign bit.
  ''' </summary>
  Private Shared Function IntegerToColor(dec As Int32) As ColorValue
    Return New ColorValue() With {
         .A = (dec >> 24) And &HFF,
         .R = (dec >> 16) And &HFF,
         .G = (dec >> 8) And &HFF,
         .B = dec And &HFF
        }
  End Function

  Private Class ColorValue
    Public R As Int32
    Public G As Int32
    Public B As Int32
    Public A As Int32
  End Class

End Class
