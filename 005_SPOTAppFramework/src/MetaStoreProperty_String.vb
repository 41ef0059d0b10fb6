''' <summary>
''' Defines a multi-line text property that stores its text unchanged, shows a size and line-count
''' summary in place of the text, and after initialization can load its root value from an embedded
''' resource. DALTETECColor packs a color into one Integer in ARGB order, with alpha in the top byte
''' followed by red, green and blue, and offers opaque named presets built through its Integer
''' conversion. The remaining classes are attributes that each hold the single value given to their
''' constructor, for code that reads them by reflection.
''' </summary>
Public Class MultiLineStringProperty
    Inherits MetaStoreProperty(Of String)

    ''' <summary>
    ''' One node type is shared by every instance; unlike DoubleProperty, it asks for a custom
    ''' editor instead of the framework editor.
    ''' </summary>
    Private Shared NodeTypeInfo As New MetaStoreNodeType(
        Guid.Parse("{0C6AC263-CC22-47B7-AAF1-57512473FEAB}"),
        "MultiLine String Property",
        HasValues.HasValues,
        True,
        "",
        ValueEditMode.UseCustomEditor
    )

    Private _NodeType As MetaStoreNodeType = NodeTypeInfo
    Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
        Get
            Return Me._NodeType
        End Get
    End Property

    ''' <summary>
    ''' These overrides keep their delegates in private fields so the constructors below can set the
    ''' behaviour per instance.
    ''' </summary>
    Private _ElementToDisplayConverter As ElementToDisplayConverter(Of String)
    Public Overrides Property ElementToDisplayConverter As ElementToDisplayConverter(Of String)
        Get
            Return _ElementToDisplayConverter
        End Get
        Set(value As ElementToDisplayConverter(Of String))
            _ElementToDisplayConverter = value
        End Set
    End Property

    Private _Serializer As ElementSerializer(Of String)
    Public Overrides Property Serializer As ElementSerializer(Of String)
        Get
            Return _Serializer
        End Get
        Set(value As ElementSerializer(Of String))
            _Serializer = value
        End Set
    End Property

    Private _Deserializer As ElementDeserializer(Of String)
    Public Overrides Property Deserializer As ElementDeserializer(Of String)
        Get
            Return _Deserializer
        End Get
        Set(value As ElementDeserializer(Of String))
            _Deserializer = value
        End Set
    End Property

    Private _InitializePost As MetaStoreNode.NodeInitializer
    Public Overrides Property InitializePost As MetaStoreNode.NodeInitializer
        Get
            Return _InitializePost
        End Get
        Set(value As MetaStoreNode.NodeInitializer)
            _InitializePost = value
        End Set
    End Property

    Private _MaxLength As Nullable(Of Integer)
    Public Overridable Property MaxLength As Nullable(Of Integer)
        Get
            Return _MaxLength
        End Get
        Set(value As Nullable(Of Integer))
            _MaxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Both constructors install the same converter, serializer, deserializer and post-initializer,
    ''' so a change to one must be copied to the other.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        Me.ElementToDisplayConverter = Function(v As String) As String
                                           If v.ValueOrEmpty = String.Empty Then
                                               Return "<Empty>"
                                           Else
                                               ' Splitting on CR and LF as separate characters and
                                               ' dropping empty entries counts only non-blank
                                               ' lines. For example, "a" CrLf CrLf "b" is 6 chars
                                               ' and gives 2 entries, so the summary reads Size=6
                                               ' chars (2 lines); text made only of line breaks
                                               ' counts 0 lines.
                                               Dim l As Integer = v.Split(ControlChars.CrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries).Count
                                               ' Uses the singular only when a count is exactly 1,
                                               ' giving results such as 1 char and 0 lines.
                                               Return $"Size={v.Length} char{If(v.Length = 1, String.Empty, "s")} ({l} line{If(l = 1, String.Empty, "s")})"
                                           End If
                                       End Function

        ' The serializer and deserializer pass the text through ValueOrEmpty with no escaping or
        ' encoding, so the stored string is the value itself.
        Me.Serializer = Function(v As MetaStoreValue(Of String)) As String
                            Return v.Value.ValueOrEmpty
                        End Function

        Me.Deserializer = Function(d As String) As String
                              Return d.ValueOrEmpty
                          End Function

        ' AddressOf Me binds the initializer to this instance, so it reads this property's own
        ' ResourceKey when invoked.
        Me.InitializePost = AddressOf Me.PerformEmbeddedResourceProcessing

    End Sub

    Public Sub New(
            Optional defaultValue As String = "",
            Optional allowedValues As IEnumerable(Of String) = Nothing,
            Optional isRequired As Boolean = False
        )

        ' defaultValue, allowedValues and isRequired go to the base constructor together with
        ' PropertyTarget.All; the two empty strings are passed unchanged.
        MyBase.New(defaultValue, "", allowedValues, "", PropertyTarget.All, isRequired)

        Me.ElementToDisplayConverter = Function(v As String) As String
                                           If v.ValueOrEmpty = String.Empty Then
                                               Return "<Empty>"
                                           Else
                                               Dim l As Integer = v.Split(ControlChars.CrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries).Count
                                               Return $"Size={v.Length} char{If(v.Length = 1, String.Empty, "s")} ({l} line{If(l = 1, String.Empty, "s")})"
                                           End If
                                       End Function

        Me.Serializer = Function(v As MetaStoreValue(Of String)) As String
                            Return v.Value.ValueOrEmpty
                        End Function

        Me.Deserializer = Function(d As String) As String
                              Return d.ValueOrEmpty
                          End Function

        Me.InitializePost = AddressOf Me.PerformEmbeddedResourceProcessing

    End Sub

    ''' <summary>
    ''' Fills the root value from an embedded resource by upper-casing the last backslash-separated
    ''' part of ResourceKey and matching it as a prefix after the application's resource prefix. For
    ''' ResourceKey Scripts\Setup.sql, the search is for a map key that starts with the prefix
    ''' followed by .SETUP.SQL. The first match in map order wins, so a shorter part such as SETUP
    ''' would also match SETUPDATA entries.
    ''' </summary>
    Private Function PerformEmbeddedResourceProcessing(c As AppRuntimeContext, r As MetaStoreNode, p As MetaStoreNode) As OperationResult(Of Boolean)

        Try
            If Not String.IsNullOrEmpty(Me.ResourceKey) Then
                Dim rc As ResourceCacheInfo = c.App.GetResources
                ' Split always returns at least one element, so Last cannot fail; a trailing
                ' backslash yields an empty part, which the next check skips.
                Dim rk As String = Me.ResourceKey.Split("\"c).Last.ToUpper
                If Not String.IsNullOrEmpty(rk) Then
                    ' StartsWith here is case-sensitive, so a map key must contain the upper-cased
                    ' part to match. When nothing matches, f still has a value: it is the default
                    ' pair, whose Nothing key the test below treats as no resource.
                    Dim f As KeyValuePair(Of String, String)? = rc.ResourceMap.FirstOrDefault(Function(s) s.Key.StartsWith($"{rc.ResourcePrefix}.{rk}"))
                    If Not String.IsNullOrEmpty(f?.Key) Then
                        Me.SetValueFromElement(ExtractResourceString(rc.ResourceAssembly, f.Value.Value),
                                               ValueLevel.Root, "", "")
                    End If
                End If
            End If

            ' True is returned whether or not a resource was found; only an exception yields
            ' False, and the exception itself is not passed on.
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Lets a plain string be used where this property is expected; the string becomes defaultValue
    ''' of the optional-parameter constructor, with no allowed values and not required.
    ''' </summary>
    Public Shared Widening Operator CType(value As String) As MultiLineStringProperty
        Return New SPOT.AppFramework.MultiLineStringProperty(value)
    End Operator

End Class

''' <summary>
''' c is written only by the constructors, and WithAlpha returns a new object, so the shared presets
''' below can be handed out directly.
''' </summary>
Public Class DALTETECColor


    Private c As Integer

    ''' <summary>
    ''' Forces alpha to 255 whatever the top byte held, so &amp;H00FF0000 and &amp;H7FFF0000 both
    ''' become &amp;HFFFF0000.
    ''' </summary>
    Public Sub New(color As Integer)
        Me.c = color
        Me.c = Me.c Or &HFF000000
    End Sub

    Public Sub New(color As Integer, alpha As Byte)
        ' Keeps the low 24 color bits and replaces the top byte; the shift is unchecked, so an
        ' alpha of 255 simply makes the Integer negative.
        Me.c = (color And &HFFFFFF) Or (CInt(alpha) << 24)
    End Sub

    Public Sub New(color As Integer, alpha As Double)
        ' Alpha outside 0.0 to 1.0 throws; inside that range, CInt rounds half to even, so 0.5
        ' gives 127.5, which rounds to 128.
        If alpha < 0.0 OrElse alpha > 1.0 Then Throw New ArgumentException("Invalid alpha value")
        Me.c = (color And &HFFFFFF) Or (CInt(alpha * 255) << 24)
    End Sub

    Public Function WithAlpha(alpha As Byte) As DALTETECColor
        Return New DALTETECColor(Me.c, alpha)
    End Function

    Public Function WithAlpha(alpha As Double) As DALTETECColor
        Return New DALTETECColor(Me.c, alpha)
    End Function

    ''' <summary>
    ''' Starts with opaque alpha; the one-argument constructor then ORs in &amp;HFF000000 again,
    ''' which changes nothing. For example, FromRGB(255, 128, 0) packs to &amp;HFFFF8000.
    ''' </summary>
    Public Shared Function FromRGB(R As Byte, G As Byte, B As Byte) As DALTETECColor
        Dim c As Integer = &HFF000000
        c = c Or (CInt(R) << 16)
        c = c Or (CInt(G) << 8)
        c = c Or B
        Return New DALTETECColor(c)
    End Function

    ''' <summary>
    ''' Builds the opaque color first, then swaps in the requested alpha through the matching
    ''' WithAlpha overload.
    ''' </summary>
    Public Shared Function FromRGBA(R As Byte, G As Byte, B As Byte, A As Byte) As DALTETECColor
        Return FromRGB(R, G, B).WithAlpha(A)
    End Function

    Public Shared Function FromRGBA(R As Byte, G As Byte, B As Byte, A As Double) As DALTETECColor
        Return FromRGB(R, G, B).WithAlpha(A)
    End Function

    ''' <summary>
    ''' Every Integer converts through the one-argument constructor, so the result is always opaque;
    ''' this conversion is what gives the presets below alpha 255.
    ''' </summary>
    Public Shared Widening Operator CType(v As Integer) As DALTETECColor
        Return New DALTETECColor(v)
    End Operator

    ''' <summary>
    ''' Returns the packed ARGB value; the argument must not be Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(v As DALTETECColor) As Integer
        Return v.c
    End Operator

    ''' <summary>
    ''' Created once and shared by every caller; &amp;H0 passes through the widening conversion, so
    ''' Black is stored as &amp;HFF000000.
    ''' </summary>
    Private Shared _Black As DALTETECColor = &H0
    Public Shared ReadOnly Property Black As DALTETECColor
        Get
            Return DALTETECColor._Black
        End Get
    End Property

    Private Shared _Blue As DALTETECColor = &HFF
    Public Shared ReadOnly Property Blue As DALTETECColor
        Get
            Return DALTETECColor._Blue
        End Get
    End Property

    Private Shared _Brown As DALTETECColor = &H996633
    Public Shared ReadOnly Property Brown As DALTETECColor
        Get
            Return DALTETECColor._Brown
        End Get
    End Property

    ''' <summary>
    ''' The only preset built with an explicit alpha: 0.0 gives a top byte of 0, so Clear packs to
    ''' 0, which is fully transparent.
    ''' </summary>
    Private Shared _Clear As DALTETECColor = New DALTETECColor(&H0, 0.0)
    Public Shared ReadOnly Property Clear As DALTETECColor
        Get
            Return DALTETECColor._Clear
        End Get
    End Property

    Private Shared _Cyan As DALTETECColor = &HFFFF
    Public Shared ReadOnly Property Cyan As DALTETECColor
        Get
            Return DALTETECColor._Cyan
        End Get
    End Property

    Private Shared _DarkBlue As DALTETECColor = &H15DA8
    Public Shared ReadOnly Property DarkBlue As DALTETECColor
        Get
            Return DALTETECColor._DarkBlue
        End Get
    End Property

    Private Shared _DarkGray As DALTETECColor = &H515151
    Public Shared ReadOnly Property DarkGray As DALTETECColor
        Get
            Return DALTETECColor._DarkGray
        End Get
    End Property

    Private Shared _Gray As DALTETECColor = &H808080
    Public Shared ReadOnly Property Gray As DALTETECColor
        Get
            Return DALTETECColor._Gray
        End Get
    End Property

    Private Shared _Green As DALTETECColor = &HFF00
    Public Shared ReadOnly Property Green As DALTETECColor
        Get
            Return DALTETECColor._Green
        End Get
    End Property

    Private Shared _LightGray As DALTETECColor = &HAAAAAA
    Public Shared ReadOnly Property LightGray As DALTETECColor
        Get
            Return DALTETECColor._LightGray
        End Get
    End Property

    Private Shared _Magenta As DALTETECColor = &HFF00FF
    Public Shared ReadOnly Property Magenta As DALTETECColor
        Get
            Return DALTETECColor._Magenta
        End Get
    End Property

    Private Shared _Orange As DALTETECColor = &HFF8000
    Public Shared ReadOnly Property Orange As DALTETECColor
        Get
            Return DALTETECColor._Orange
        End Get
    End Property

    Private Shared _Purple As DALTETECColor = &H800080
    Public Shared ReadOnly Property Purple As DALTETECColor
        Get
            Return DALTETECColor._Purple
        End Get
    End Property

    Private Shared _Red As DALTETECColor = &HFF0000
    Public Shared ReadOnly Property Red As DALTETECColor
        Get
            Return DALTETECColor._Red
        End Get
    End Property

    Private Shared _White As DALTETECColor = &HFFFFFF
    Public Shared ReadOnly Property White As DALTETECColor
        Get
            Return DALTETECColor._White
        End Get
    End Property

    Private Shared _Yellow As DALTETECColor = &HFFFF00
    Public Shared ReadOnly Property Yellow As DALTETECColor
        Get
            Return DALTETECColor._Yellow
        End Get
    End Property

End Class

''' <summary>
''' AttributeUsage leaves AllowMultiple at its default, so each of these attributes can be applied
''' at most once per target.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class CaptionAttribute
    Inherits Attribute

    Public Caption As String

    Public Sub New(caption As String)
        Me.Caption = caption
    End Sub


End Class

<AttributeUsage(AttributeTargets.All)>
Public Class DescriptionAttribute
    Inherits Attribute

    Public Description As String

    Public Sub New(description As String)
        Me.Description = description
    End Sub

End Class

<AttributeUsage(AttributeTargets.All)>
Public Class IDAttribute
    Inherits Attribute
    ''' <summary>
    ''' Guid.Parse throws FormatException for a malformed string; for an attribute, this happens
    ''' when reflection creates the attribute, not at compile time.
    ''' </summary>
    Public Sub New(id As String)
        Me.ID = Guid.Parse(id)
    End Sub
    Public Sub New(id As Guid)
        Me.ID = id
    End Sub

    Public ID As Guid
End Class

''' <summary>
''' Has the same shape as IDAttribute but is a separate type, so both IDs can sit on one target.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class ItemIDAttribute
    Inherits Attribute
    Public Sub New(id As String)
        Me.ID = Guid.Parse(id)
    End Sub
    Public Sub New(id As Guid)
        Me.ID = id
    End Sub

    Public ID As Guid
End Class

<AttributeUsage(AttributeTargets.All)>
Public Class OrdinalAttribute
    Inherits Attribute

    Public Ordinal As Integer

    Public Sub New(ordinal As Integer)
        Me.Ordinal = ordinal
    End Sub

End Class

<AttributeUsage(AttributeTargets.All)>
Public Class RequiredAttribute
    Inherits Attribute

    Public Required As Boolean

    Public Sub New(value As Boolean)
        Me.Required = value
    End Sub

End Class

<AttributeUsage(AttributeTargets.All)>
Public Class TagAttribute
    Inherits Attribute

    Public Tag As String

    Public Sub New(tag As String)
        Me.Tag = tag
    End Sub

End Class

<AttributeUsage(AttributeTargets.All)>
Public Class AccessAttribute
    Inherits Attribute

    Public AccessLevel As AccessLevel

    ''' <summary>
    ''' Omitting the argument records AccessLevel.Basic.
    ''' </summary>
    Public Sub New(Optional level As AccessLevel = AccessLevel.Basic)
        Me.AccessLevel = level
    End Sub

End Class

<AttributeUsage(AttributeTargets.All)>
Public Class ResourceKeyAttribute
    Inherits Attribute

    Private _Key As String
    Public Property Key As String
        Get
            Return _Key
        End Get
        Set(value As String)
            _Key = value
        End Set
    End Property

    Public Sub New(key As String)
        Me.Key = key
    End Sub

End Class

<AttributeUsage(AttributeTargets.All)>
Public Class ExcludeComponentsAttribute
    Inherits Attribute

    Private _ComponentNames As String
    Public Property ComponentNames As String
        Get
            Return _ComponentNames
        End Get
        Set(value As String)
            _ComponentNames = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the names as one string; no splitting or parsing happens here.
    ''' </summary>
    Public Sub New(componentsToExclude As String)
        Me.ComponentNames = componentsToExclude
    End Sub

End Class
