' Provides a metastore property whose values are the members of the enum given as TEnum. Both
' constructors run Init, which rejects non-enum types, fills AllowedValues with one root-level
' value per enum member, and installs converters that store and display a value by its member name
' and read names back with Enum.TryParse.
Imports System.Reflection

Public Class EnumProperty(Of TEnum As Structure)
  Inherits MetaStoreProperty(Of TEnum)

  Private Shared NodeTypeInfo As New MetaStoreNodeType(Guid.Parse("{89C55B66-9643-401A-950A-056AB02AF4F3}"), "Enum Property", HasValues.HasValues, True, "", ValueEditMode.UseAppFrameworkEditor)

  Private _NodeType As MetaStoreNodeType = NodeTypeInfo
  ''' <summary>
  ''' Retrieve static node type information
  ''' </summary>
  Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
    Get
      Return _NodeType
    End Get
  End Property

  ''' <summary>
  ''' Initialize a new instance of an EnumProperty having the specified TEnum type
  ''' </summary>
  Public Sub New()
    Me.Init()
  End Sub

  ''' <summary>
  ''' Initialize a new instance of an EnumProperty having the specified TEnum type
  ''' </summary>
  Public Sub New(Optional defaultValue As TEnum = Nothing, Optional displayName As String = "", Optional isOptional As Boolean = False)
    MyBase.New(defaultValue, displayName, Nothing, "", PropertyTarget.All, isOptional)
    Me.Init()
  End Sub

  Private Sub Init()
    ' The Structure constraint admits any value type, so the enum check happens here at runtime;
    ' EnumProperty(Of Integer), for example, throws on construction.
    If Not GetType(TEnum).GetTypeInfo.IsEnum Then Throw New InvalidCastException("Type specified to EnumProperty is not an Enum")

    Me.AllowedValues = New List(Of MetaStoreValue(Of TEnum))()
    For Each newVal As Object In GetType(TEnum).GetTypeInfo().GetEnumValues()
      Me.AllowedValues.Add(Me.NewValue(ValueLevel.Root, String.Empty, CType(System.Convert.ChangeType(newVal, GetType(TEnum)), TEnum), String.Empty))
    Next

    'Serializer, Deserializer, and Display/Element Converters for EnumProperty type
    Me.Serializer = Function(value) If(Not value.Value.Equals(Nothing), [Enum].GetName(GetType(TEnum), value.Value), String.Empty)
    ' An empty serialized string, or one that names no member, gives Nothing instead of raising an
    ' error.
    Me.Deserializer = Function(serialized)
                        If serialized.ValueOrEmpty = String.Empty Then
                          Return Nothing
                        Else
                          Dim parsed As TEnum = Nothing
                          Return If([Enum].TryParse(serialized, parsed), parsed, Nothing)
                        End If
                      End Function
    Me.DisplayToElementConverter = Function(display, original)
                                     Dim parsed As TEnum = Nothing
                                     ' This TryParse overload is case-sensitive and also accepts
                                     ' numeric text: with members Red and Green, "Green" and "1"
                                     ' both give Green, while "green" gives Nothing.
                                     If Not [Enum].TryParse(display, parsed) Then Return Nothing
                                     Return parsed
                                   End Function
    ' Enum.GetName returns Nothing for a value that matches no named member, such as a combined
    ' flags value.
    Me.ElementToDisplayConverter = Function(value) [Enum].GetName(GetType(TEnum), value)
  End Sub

End Class
