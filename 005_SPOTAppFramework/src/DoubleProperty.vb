''' <summary>
''' A stored property holding a Double, typed by one shared node type that has values and uses the
''' framework's own editor. Its constructors can set a caption, store an initial value at the root
''' level, or both; when both are given, the caption is set first.
''' </summary>
Public Class DoubleProperty
    Inherits MetaStoreProperty(Of Double)

    Private Shared NodeTypeInfo As New MetaStoreNodeType(
        Guid.Parse("{DD16F65B-A6AE-4075-8681-B62EF5AB71CD}"),
        "Double Property",
        HasValues.HasValues,
        True,
        "",
        ValueEditMode.UseAppFrameworkEditor
    )

    Private _NodeType As MetaStoreNodeType = NodeTypeInfo
    Public Overrides ReadOnly Property NodeType As MetaStoreNodeType
        Get
            Return Me._NodeType
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(caption As String)
        MyBase.New()
        Me.Caption = caption
    End Sub

    Public Sub New(rootValue As Double)
        MyBase.New()
        Me.SetValue(ValueLevel.Root, String.Empty, rootValue, String.Empty)
    End Sub

    Public Sub New(rootValue As Double, caption As String)
        MyBase.New()
        Me.Caption = caption
        Me.SetValue(ValueLevel.Root, String.Empty, rootValue, String.Empty)
    End Sub

End Class
