''' <summary>
''' Attaches display metadata to a method parameter: a display name, a singular name, a
''' PropertyTarget scope and a default value. Every constructor argument is optional, so callers can
''' set any subset by name.
''' </summary>
<AttributeUsage(AttributeTargets.Parameter)>
Public Class AppMethodParameterAttribute
  Inherits Attribute

#Region " Properties "

  Public Property DisplayName As String = String.Empty
  Public Property SingularName As String = String.Empty
  Public Property Target As PropertyTarget = PropertyTarget.All
  Public Property DefaultValue As Object = Nothing

#End Region

#Region " Constructors "

  Public Sub New(Optional displayName As String = "", Optional singularName As String = "",
                 Optional target As PropertyTarget = PropertyTarget.All,
                 Optional defaultValue As Object = Nothing)

    Me.DisplayName = displayName
    Me.SingularName = singularName
    Me.Target = target
    Me.DefaultValue = defaultValue

  End Sub

#End Region

End Class
