Imports System.Runtime.Serialization
Imports Newtonsoft.Json

''' <summary>
''' One value of a property at one scope. Its serialized and display forms are produced by
''' delegates on ParentProperty.
''' </summary>
Public NotInheritable Class MetaStoreValue(Of TElement)
  Inherits CrossAppDomainObject

  ''' <summary>
  ''' Must be set before SerializedValue or DisplayValue is used, because both call its delegates.
  ''' It is not serialized.
  ''' </summary>
  <IgnoreDataMember> Public ParentProperty As MetaStoreProperty(Of TElement)

  ' Switch value kind
  Private vk As ValueKind = SPOT.AppFramework.ValueKind.Empty
  Private ovk As ValueKind = SPOT.AppFramework.ValueKind.Empty

  ''' <summary>
  ''' The level of this definition.
  ''' </summary>
  <DataMember(Name:="L")>
  <JsonProperty(PropertyName:="L")> Public Property Level As ValueLevel = SPOT.AppFramework.ValueLevel.Root
  ''' <summary>
  ''' This is the level of match. 
  ''' </summary>
  <DataMember(Name:="LS")>
  <JsonProperty(PropertyName:="LS")> Public Property LevelSpecifier As String = String.Empty

  <DataMember(Name:="T")>
  <JsonProperty(PropertyName:="T")> Public Property Tag As String

  <DataMember(Name:="E")>
  <JsonProperty(PropertyName:="E")> Public Property ScriptText As String
  <DataMember(Name:="ES")>
  <JsonProperty(PropertyName:="ES")> Public Property OriginalScriptText As String
  <DataMember(Name:="S")>
  <JsonProperty(PropertyName:="S")> Public Property Kind As ValueKind
    Get
      Return vk
    End Get
    Set(value As ValueKind)
      vk = value
      If vk <> ValueKind.SpecifiedValue Then value = ValueKind.Empty
    End Set
  End Property

  <IgnoreDataMember> Public Property OriginalKind As ValueKind
    Get
      Return ovk
    End Get
    Set(value As ValueKind)
      ovk = value
      If ovk <> ValueKind.SpecifiedValue Then value = ValueKind.Empty
    End Set
  End Property

  ''' <summary>
  ''' There is no backing field. Reading always serializes the current Value, and writing replaces
  ''' Value.
  ''' </summary>
  <DataMember(Name:="V")>
  <JsonProperty(PropertyName:="V")> Public Property SerializedValue As String
    Get
      ' Special Serialzer. Keeps this object from threading (this does not use any inheritable instance data, but it invokes a delegate)
      Return ParentProperty.Serializer.Invoke(Me)
    End Get
    Set(value As String)
      Me.Value = ParentProperty.Deserializer.Invoke(value)
    End Set
  End Property

  <IgnoreDataMember> Public Property OriginalSerializedValue As String

  Private _Value As TElement
  Private _OriginalValue As TElement

  ''' <summary>
  ''' Manipulating this value can have multiple threading issues. 
  ''' </summary>
  <IgnoreDataMember> Public Property Value As TElement
    Get
      Return _Value
    End Get
    Set(value As TElement)
      _Value = value
    End Set
  End Property

  <IgnoreDataMember> Public Property OriginalValue As TElement
    Get
      Return _OriginalValue
    End Get
    Set(value As TElement)
      _OriginalValue = value
    End Set
  End Property

  <IgnoreDataMember> Public Property IsDeleted As Boolean = False
  ''' <summary>
  ''' If the value is provided by a node instance, this identifies which node instance it is provided by
  ''' </summary>
  <IgnoreDataMember> Public Property NodeInstanceID As Guid

  <IgnoreDataMember> Public Property RetrievedFromStorage As Boolean = False

  <IgnoreDataMember> Public Property ValueNotLoaded As Boolean = False
  Private Property CachedDisplayValue As String

  <IgnoreDataMember> Public Property DisplayValue As String
    Get
      Select Case Kind
        Case ValueKind.Empty
          Return "<Not Set>"
        Case ValueKind.UseRoot
          Return "<Use Default>"
        Case ValueKind.Script
          ' Splits on CR-LF pairs and on lone CR or LF characters. Text with no line break gives
          ' "<Script (1 line)>".
          Dim i = ScriptText.ValueOrEmpty.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.None).Length
          Return $"<Script ({i} line{If(i = 1, String.Empty, "s")})>"
        Case Else
          ' While the value is not loaded, the display text comes from the cache and Value is
          ' never converted.
          If ValueNotLoaded Then
            Return CachedDisplayValue
          Else
            Return Me.ParentProperty.ElementToDisplayConverter.Invoke(Me.Value)
          End If
      End Select
    End Get
    Set(value As String)
      ' Kind must be set before this, because it picks the branch. For non-specified kinds the
      ' text is ignored and Value is cleared.
      Select Case Kind
        Case ValueKind.Empty
          Me.Value = Nothing
        Case ValueKind.UseRoot
          Me.Value = Nothing
        Case ValueKind.Script
          Me.Value = Nothing
        Case Else
          If ValueNotLoaded Then
            CachedDisplayValue = value
          Else
            ' The converter also receives this instance, not just the text.
            Me.Value = Me.ParentProperty.DisplayToElementConverter.Invoke(value, Me)
          End If
      End Select
    End Set
  End Property


  ''' <summary>
  ''' Friend, so every value is created inside this assembly and is tied to its parent property
  ''' from the start.
  ''' </summary>
  Friend Sub New(ByVal parent As MetaStoreProperty(Of TElement))
    ParentProperty = parent
  End Sub


End Class
