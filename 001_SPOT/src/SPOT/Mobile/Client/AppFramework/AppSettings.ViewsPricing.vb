' Declares the pricing view's configurable settings as a node nested inside AppSettings and
' ViewSettingsNode. Each setting lives in a private field holding a typed framework property
' object (string, color, font, double, boolean, image or multi-line string) and is exposed through
' a public read-write property. Every public property carries Ordinal, ID, Caption and
' AccessAttribute attributes, the last always at AccessLevel.Development, and each field
' initializer supplies the object's starting value. The constructor then calls SetValueAsEmpty at
' the Development value level on seventeen style settings. Visual Basic runs instance field
' initializers before the constructor body, so those objects already exist when it does, while the
' text, icon, header, switch and disclaimer content settings keep only their initializer values.
Option Strict On
Option Explicit On

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits SYTANOR.AppFramework.MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits SYTANOR.AppFramework.MetaStoreContainer

        Partial Public Class ViewSettingsPricingNode
            Inherits SYTANOR.AppFramework.MetaStoreContainer

            ''' <summary>
            ''' Field initializers have already run when this body starts, because Visual Basic
            ''' executes them after the implicit base constructor call and before the first
            ''' statement here. Each With block therefore works on the object its field was created
            ''' with. If one of these fields had no initializer, its getter would return Nothing and
            ''' the call inside the With would raise a NullReferenceException. The blocks do not
            ''' follow the Ordinal order of the declarations below.
            ''' </summary>
            Public Sub New()
                ''Style Settings
                With TabEntryFont
                    ' Every block passes the same three arguments: ValueLevel.Development and two
                    ' String.Empty values. A change to the level or to either string has to be
                    ' repeated in all seventeen blocks to keep the style settings treated alike.
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                ' The alpha setting is a DoubleProperty, not a color or font, yet it receives the
                ' same call. SetValueAsEmpty is therefore reached through ColorProperty,
                ' FontProperty and DoubleProperty objects alike in this constructor.
                With TabEntryHighlightedAlpha
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TabEntrySelectedForegroundColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TabEntrySelectedBackgroundColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TabEntryStandardForegroundColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TabEntryStandardBackgroundColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableHeaderBackgroundColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableHeaderFont
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableHeaderForegroundColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableEntrySeparatorColor1
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableEntrySeparatorColor2
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableEntryStandardColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableEntryStandardFont
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableEntryHighlightedColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With TableEntryHighlightedFont
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                ' The two disclaimer link style settings are included in this pass. The disclaimer
                ' switch, link text, content link and content body declared below are not, so
                ' those keep only their field defaults.
                With PricingDisclaimerLinkColor
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
                With PricingDisclaimerLinkFont
                    .SetValueAsEmpty(SYTANOR.AppFramework.ValueLevel.Development, String.Empty, String.Empty)
                End With
            End Sub

            ''' <summary>
            ''' The view title defaults to the literal "Pricing". Like every string setting in this
            ''' class, it is left out of the constructor pass and holds this value until a caller
            ''' assigns a different StringProperty.
            ''' </summary>
            Private _ViewTitle As SYTANOR.AppFramework.StringProperty = New SYTANOR.AppFramework.StringProperty("Pricing")

            ''' <summary>
            ''' The ID attribute carries a GUID string that is independent of the property name, so
            ''' renaming the property leaves that value unchanged. Each property in this class has
            ''' its own distinct ID string.
            ''' </summary>
            <SYTANOR.AppFramework.Ordinal(1),
             SYTANOR.AppFramework.ID("{27BAA723-DFF1-4793-AD0D-8A1F8AEECB98}"),
             SYTANOR.AppFramework.Caption("View Title"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property ViewTitle() As SYTANOR.AppFramework.StringProperty
                Get
                    Return _ViewTitle
                End Get
                Set(ByVal value As SYTANOR.AppFramework.StringProperty)
                    ' The setter replaces the whole StringProperty object rather than altering the
                    ' value inside it. Any code still holding the previous object keeps seeing
                    ' that object, and every setter in this class behaves the same way.
                    _ViewTitle = value
                End Set
            End Property

            ''' <summary>
            ''' This default is built by an explicit CType from an integer literal instead of a
            ''' named DALTETECColor member; Option Strict On requires that conversion to be written
            ''' out. The empty second argument matches the one every ColorProperty, FontProperty and
            ''' BooleanProperty initializer in this class passes.
            ''' </summary>
            Private _TabEntryStandardBackgroundColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(CType(14737632, SYTANOR.AppFramework.DALTETECColor), "")

            <SYTANOR.AppFramework.Ordinal(2),
             SYTANOR.AppFramework.ID("{3B3A3407-EBF0-4D3F-9669-122CEA603590}"),
             SYTANOR.AppFramework.Caption("Tab Entry Unselected Background Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TabEntryStandardBackgroundColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TabEntryStandardBackgroundColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    ' For style settings, a replacement object assigned here after construction
                    ' has not had SetValueAsEmpty called on it by this class. Only the object
                    ' created by the field initializer went through the constructor pass.
                    _TabEntryStandardBackgroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' DarkBlue is also the default of TableEntryHighlightedColor. Each field builds its
            ''' own ColorProperty, so changing one of these two settings leaves the other as it was.
            ''' </summary>
            Private _TabEntryStandardForegroundColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.DarkBlue, "")

            <SYTANOR.AppFramework.Ordinal(3),
             SYTANOR.AppFramework.ID("{0525BC96-5650-4EFB-A2AC-4A668EFF94C7}"),
             SYTANOR.AppFramework.Caption("Tab Entry Standard Foreground Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TabEntryStandardForegroundColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TabEntryStandardForegroundColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TabEntryStandardForegroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' The selected tab background again comes from an integer literal converted with
            ''' CType. The number is passed on as is, with no further calculation in this class.
            ''' </summary>
            Private _TabEntrySelectedBackgroundColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(CType(24746, SYTANOR.AppFramework.DALTETECColor), "")

            <SYTANOR.AppFramework.Ordinal(4),
             SYTANOR.AppFramework.ID("{EDC0C40E-C2FE-4BB2-8C9F-9A2AC74CA2DC}"),
             SYTANOR.AppFramework.Caption("Tab Entry Selected Background Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TabEntrySelectedBackgroundColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TabEntrySelectedBackgroundColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TabEntrySelectedBackgroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' White is the default for three settings here: selected tab foreground, table header
            ''' foreground and table entry separator color 2. Each one is a separate object.
            ''' </summary>
            Private _TabEntrySelectedForegroundColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.White, "")

            <SYTANOR.AppFramework.Ordinal(5),
             SYTANOR.AppFramework.ID("{3769E427-21F8-41FD-9F8F-D90F012A639C}"),
             SYTANOR.AppFramework.Caption("Tab Entry Selected Foreground Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TabEntrySelectedForegroundColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TabEntrySelectedForegroundColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TabEntrySelectedForegroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' This is the only DoubleProperty in the class, and its initializer passes just the
            ''' number, with no second string argument like the color, font and boolean
            ''' initializers. Nothing here limits the range of the value, so a caller may assign a
            ''' DoubleProperty holding any Double.
            ''' </summary>
            Private _TabEntryHighlightedAlpha As SYTANOR.AppFramework.DoubleProperty = New SYTANOR.AppFramework.DoubleProperty(0.25)

            <SYTANOR.AppFramework.Ordinal(6),
             SYTANOR.AppFramework.ID("{66CCB4D0-8055-4790-B83C-4C5DAA18E812}"),
             SYTANOR.AppFramework.Caption("Tab Entry Highlighted Alpha"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TabEntryHighlightedAlpha() As SYTANOR.AppFramework.DoubleProperty
                Get
                    Return _TabEntryHighlightedAlpha
                End Get
                Set(ByVal value As SYTANOR.AppFramework.DoubleProperty)
                    _TabEntryHighlightedAlpha = value
                End Set
            End Property

            ''' <summary>
            ''' DALTETECFonts is referenced without a namespace qualifier, unlike the
            ''' SYTANOR.AppFramework types. It must therefore resolve through the enclosing
            ''' namespace or a project import for every font initializer in this class to compile.
            ''' </summary>
            Private _TabEntryFont As SYTANOR.AppFramework.FontProperty = New SYTANOR.AppFramework.FontProperty(DALTETECFonts.FieldTextLight, "")

            <SYTANOR.AppFramework.Ordinal(7),
             SYTANOR.AppFramework.ID("{BB7D1D58-C230-41B8-AFDC-5DDD48BBBC8F}"),
             SYTANOR.AppFramework.Caption("Tab Entry Font"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TabEntryFont() As SYTANOR.AppFramework.FontProperty
                Get
                    Return _TabEntryFont
                End Get
                Set(ByVal value As SYTANOR.AppFramework.FontProperty)
                    _TabEntryFont = value
                End Set
            End Property

            ''' <summary>
            ''' Header foreground (White) and header background (DarkGray) are separate settings.
            ''' The header text color can be changed without touching the header fill, and the
            ''' reverse.
            ''' </summary>
            Private _TableHeaderForegroundColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.White, "")

            <SYTANOR.AppFramework.Ordinal(8),
             SYTANOR.AppFramework.ID("{535E4563-0C34-4354-BC56-019499A2788C}"),
             SYTANOR.AppFramework.Caption("Table Header Foreground Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableHeaderForegroundColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TableHeaderForegroundColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TableHeaderForegroundColor = value
                End Set
            End Property

            Private _TableHeaderBackgroundColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.DarkGray, "")

            <SYTANOR.AppFramework.Ordinal(9),
             SYTANOR.AppFramework.ID("{2FC68EA7-2E9F-4CD9-ABD3-24018984A34D}"),
             SYTANOR.AppFramework.Caption("Table Header Background Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableHeaderBackgroundColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TableHeaderBackgroundColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TableHeaderBackgroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' The header font starts from TableHeaderTextBold, while both table entry fonts below
            ''' start from TableEntryTitleSemibold.
            ''' </summary>
            Private _TableHeaderFont As SYTANOR.AppFramework.FontProperty = New SYTANOR.AppFramework.FontProperty(DALTETECFonts.TableHeaderTextBold, "")

            <SYTANOR.AppFramework.Ordinal(10),
             SYTANOR.AppFramework.ID("{14795106-2C3B-4C0B-AB37-C3B40DA1FDC2}"),
             SYTANOR.AppFramework.Caption("Table Header Font"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableHeaderFont() As SYTANOR.AppFramework.FontProperty
                Get
                    Return _TableHeaderFont
                End Get
                Set(ByVal value As SYTANOR.AppFramework.FontProperty)
                    _TableHeaderFont = value
                End Set
            End Property

            ''' <summary>
            ''' The standard and highlighted entry fonts share the same default member but are
            ''' separate FontProperty objects. Assigning one leaves the other unchanged, so they
            ''' differ only after one is replaced or altered.
            ''' </summary>
            Private _TableEntryStandardFont As SYTANOR.AppFramework.FontProperty = New SYTANOR.AppFramework.FontProperty(DALTETECFonts.TableEntryTitleSemibold, "")

            <SYTANOR.AppFramework.Ordinal(11),
             SYTANOR.AppFramework.ID("{91DF16AD-A277-43D4-8680-B3C8B3509ACF}"),
             SYTANOR.AppFramework.Caption("Table Entry Standard Font"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableEntryStandardFont() As SYTANOR.AppFramework.FontProperty
                Get
                    Return _TableEntryStandardFont
                End Get
                Set(ByVal value As SYTANOR.AppFramework.FontProperty)
                    _TableEntryStandardFont = value
                End Set
            End Property

            ''' <summary>
            ''' Standard entry color DarkGray versus highlighted entry color DarkBlue is the only
            ''' default difference between the standard and highlighted entry settings, because
            ''' their fonts start out the same.
            ''' </summary>
            Private _TableEntryStandardColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.DarkGray, "")

            <SYTANOR.AppFramework.Ordinal(12),
             SYTANOR.AppFramework.ID("{78DDB535-5B61-4EC0-B3CF-67EBFB2121F5}"),
             SYTANOR.AppFramework.Caption("Table Entry Standard Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableEntryStandardColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TableEntryStandardColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TableEntryStandardColor = value
                End Set
            End Property

            Private _TableEntryHighlightedFont As SYTANOR.AppFramework.FontProperty = New SYTANOR.AppFramework.FontProperty(DALTETECFonts.TableEntryTitleSemibold, "")

            <SYTANOR.AppFramework.Ordinal(13),
             SYTANOR.AppFramework.ID("{3D9C2A67-0D7F-49A5-B8E6-25A5B15B60D3}"),
             SYTANOR.AppFramework.Caption("Table Entry Highlighted Font"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableEntryHighlightedFont() As SYTANOR.AppFramework.FontProperty
                Get
                    Return _TableEntryHighlightedFont
                End Get
                Set(ByVal value As SYTANOR.AppFramework.FontProperty)
                    _TableEntryHighlightedFont = value
                End Set
            End Property

            Private _TableEntryHighlightedColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.DarkBlue, "")

            <SYTANOR.AppFramework.Ordinal(14),
             SYTANOR.AppFramework.ID("{CC426063-82EE-4403-B115-A497F8BB0093}"),
             SYTANOR.AppFramework.Caption("Table Entry Highlighted Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableEntryHighlightedColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TableEntryHighlightedColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TableEntryHighlightedColor = value
                End Set
            End Property

            ''' <summary>
            ''' This is the one default in the class derived by a method call: WithAlpha(0.8) is
            ''' applied to DALTETECColor.Gray, and the call is evaluated anew for each instance as
            ''' its field initializer runs, not shared as a single constant.
            ''' </summary>
            Private _TableEntrySeparatorColor1 As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.Gray.WithAlpha(0.8), "")

            <SYTANOR.AppFramework.Ordinal(15),
             SYTANOR.AppFramework.ID("{C1DD4C1D-9A29-45D3-8315-EE3105CF8473}"),
             SYTANOR.AppFramework.Caption("Table Entry Separator Color 1"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableEntrySeparatorColor1() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TableEntrySeparatorColor1
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TableEntrySeparatorColor1 = value
                End Set
            End Property

            ''' <summary>
            ''' Separator color 2 defaults to plain White while separator color 1 defaults to the
            ''' Gray-derived value, so the two separator settings start out different.
            ''' </summary>
            Private _TableEntrySeparatorColor2 As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.White, "")

            <SYTANOR.AppFramework.Ordinal(16),
             SYTANOR.AppFramework.ID("{B99EC7E1-1612-407E-AF00-2209E8D023BE}"),
             SYTANOR.AppFramework.Caption("Table Entry Separator Color 2"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property TableEntrySeparatorColor2() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _TableEntrySeparatorColor2
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _TableEntrySeparatorColor2 = value
                End Set
            End Property

            ''' <summary>
            ''' The two icon settings are ImageProperty objects initialized with backslash-separated
            ''' relative names. They are the only properties in this class carrying a Tag attribute,
            ''' with the value "DPI", and neither is part of the constructor pass.
            ''' </summary>
            Private _DepartmentUnselectedIcon As SYTANOR.AppFramework.ImageProperty = New SYTANOR.AppFramework.ImageProperty("Orders\BasketUnselected")

            <SYTANOR.AppFramework.Ordinal(17),
             SYTANOR.AppFramework.ID("{F96D035C-2E2D-4738-8343-AB34D831F9EC}"),
             SYTANOR.AppFramework.Caption("Department Unselected Icon"),
             SYTANOR.AppFramework.Tag("DPI"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property DepartmentUnselectedIcon() As SYTANOR.AppFramework.ImageProperty
                Get
                    Return _DepartmentUnselectedIcon
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ImageProperty)
                    _DepartmentUnselectedIcon = value
                End Set
            End Property

            ''' <summary>
            ''' The field and property are named DepartmentIcon, while the caption says Department
            ''' Selected Icon and the default name ends in Selected. Code that wants the selected
            ''' icon has to read DepartmentIcon, and the unselected one is DepartmentUnselectedIcon.
            ''' </summary>
            Private _DepartmentIcon As SYTANOR.AppFramework.ImageProperty = New SYTANOR.AppFramework.ImageProperty("Orders\BasketSelected")

            <SYTANOR.AppFramework.Ordinal(18),
             SYTANOR.AppFramework.ID("{7F3A86CF-2A42-438E-828B-C5C4A4E15EBD}"),
             SYTANOR.AppFramework.Caption("Department Selected Icon"),
             SYTANOR.AppFramework.Tag("DPI"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property DepartmentIcon() As SYTANOR.AppFramework.ImageProperty
                Get
                    Return _DepartmentIcon
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ImageProperty)
                    _DepartmentIcon = value
                End Set
            End Property

            ''' <summary>
            ''' The item and price column headings are plain StringProperty defaults, "Item" and
            ''' "Price". Only their initializers set them in this class.
            ''' </summary>
            Private _ItemHeader As SYTANOR.AppFramework.StringProperty = New SYTANOR.AppFramework.StringProperty("Item")

            <SYTANOR.AppFramework.Ordinal(19),
             SYTANOR.AppFramework.ID("{E18F1B82-2282-4C29-9E80-A91946E11DC5}"),
             SYTANOR.AppFramework.Caption("Item Header"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property ItemHeader() As SYTANOR.AppFramework.StringProperty
                Get
                    Return _ItemHeader
                End Get
                Set(ByVal value As SYTANOR.AppFramework.StringProperty)
                    _ItemHeader = value
                End Set
            End Property

            Private _PriceHeader As SYTANOR.AppFramework.StringProperty = New SYTANOR.AppFramework.StringProperty("Price")

            <SYTANOR.AppFramework.Ordinal(20),
             SYTANOR.AppFramework.ID("{8EEBC32D-68C1-40B9-8CAB-98C87EE0FD79}"),
             SYTANOR.AppFramework.Caption("Price Header"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PriceHeader() As SYTANOR.AppFramework.StringProperty
                Get
                    Return _PriceHeader
                End Get
                Set(ByVal value As SYTANOR.AppFramework.StringProperty)
                    _PriceHeader = value
                End Set
            End Property

            ''' <summary>
            ''' The default template is just the placeholder {0}, in the composite-format form that
            ''' String.Format reads. Under that method a price text of 4.99 would come out unchanged
            ''' as "4.99", a template of "{0} each" would give "4.99 each", and a template without
            ''' {0} would drop the value altogether.
            ''' </summary>
            Private _PriceTokenizedString As SYTANOR.AppFramework.StringProperty = New SYTANOR.AppFramework.StringProperty("{0}")

            <SYTANOR.AppFramework.Ordinal(20),
             SYTANOR.AppFramework.ID("{5FFD36F1-879E-4A32-AC7E-3F413AC4E215}"),
             SYTANOR.AppFramework.Caption("Price Tokenized String"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PriceTokenizedString() As SYTANOR.AppFramework.StringProperty
                Get
                    Return _PriceTokenizedString
                End Get
                Set(ByVal value As SYTANOR.AppFramework.StringProperty)
                    _PriceTokenizedString = value
                End Set
            End Property

            ''' <summary>
            ''' The disclaimer switch defaults to False through its BooleanProperty initializer.
            ''' Nothing in this class reads it, and the disclaimer text, font, color, link and body
            ''' settings that follow keep their own separate defaults regardless of it.
            ''' </summary>
            Private _PricingDisclaimerEnabled As SYTANOR.AppFramework.BooleanProperty = New SYTANOR.AppFramework.BooleanProperty(False, "")

            <SYTANOR.AppFramework.Ordinal(21),
             SYTANOR.AppFramework.ID("{4F279440-B44C-46D7-8E2A-D9B744728C01}"),
             SYTANOR.AppFramework.Caption("Pricing Disclaimer Enabled"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PricingDisclaimerEnabled() As SYTANOR.AppFramework.BooleanProperty
                Get
                    Return _PricingDisclaimerEnabled
                End Get
                Set(ByVal value As SYTANOR.AppFramework.BooleanProperty)
                    _PricingDisclaimerEnabled = value
                End Set
            End Property

            ''' <summary>
            ''' The link text defaults to "Pricing Disclaimer" and is not in the constructor pass,
            ''' whereas the link's font and color are.
            ''' </summary>
            Private _PricingDisclaimerLinkText As SYTANOR.AppFramework.StringProperty = New SYTANOR.AppFramework.StringProperty("Pricing Disclaimer")

            <SYTANOR.AppFramework.Ordinal(22),
             SYTANOR.AppFramework.ID("{4F2A82CE-D8CF-4033-BC50-F35134E8F9B0}"),
             SYTANOR.AppFramework.Caption("Pricing Disclaimer Link Text"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PricingDisclaimerLinkText() As SYTANOR.AppFramework.StringProperty
                Get
                    Return _PricingDisclaimerLinkText
                End Get
                Set(ByVal value As SYTANOR.AppFramework.StringProperty)
                    _PricingDisclaimerLinkText = value
                End Set
            End Property

            ''' <summary>
            ''' The link font default comes from DALTETECFonts.LinkTitle, a different member from
            ''' every table and tab font default in this class.
            ''' </summary>
            Private _PricingDisclaimerLinkFont As SYTANOR.AppFramework.FontProperty = New SYTANOR.AppFramework.FontProperty(DALTETECFonts.LinkTitle, "")

            <SYTANOR.AppFramework.Ordinal(23),
             SYTANOR.AppFramework.ID("{0C08D393-2FFA-4004-8EC1-277F93579D3E}"),
             SYTANOR.AppFramework.Caption("Pricing Disclaimer Link Font"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PricingDisclaimerLinkFont() As SYTANOR.AppFramework.FontProperty
                Get
                    Return _PricingDisclaimerLinkFont
                End Get
                Set(ByVal value As SYTANOR.AppFramework.FontProperty)
                    _PricingDisclaimerLinkFont = value
                End Set
            End Property

            ''' <summary>
            ''' DarkGray is also the default of the table header background and the standard entry
            ''' color. Each is its own object, so changing one leaves the other two as they were.
            ''' </summary>
            Private _PricingDisclaimerLinkColor As SYTANOR.AppFramework.ColorProperty = New SYTANOR.AppFramework.ColorProperty(SYTANOR.AppFramework.DALTETECColor.DarkGray, "")

            <SYTANOR.AppFramework.Ordinal(24),
             SYTANOR.AppFramework.ID("{42E2A124-DABC-4E63-8500-0A71C40E8B1A}"),
             SYTANOR.AppFramework.Caption("Pricing Disclaimer Link Color"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PricingDisclaimerLinkColor() As SYTANOR.AppFramework.ColorProperty
                Get
                    Return _PricingDisclaimerLinkColor
                End Get
                Set(ByVal value As SYTANOR.AppFramework.ColorProperty)
                    _PricingDisclaimerLinkColor = value
                End Set
            End Property

            ''' <summary>
            ''' The content link is held as a plain StringProperty. Nothing in this class checks
            ''' that the assigned text is a well-formed URL, so any string can be stored.
            ''' </summary>
            Private _PricingDisclaimerContentLink As SYTANOR.AppFramework.StringProperty = New SYTANOR.AppFramework.StringProperty("http://www.vendor.example/mobile/terms/pricingdisclaimer.htm")

            <SYTANOR.AppFramework.Ordinal(25),
             SYTANOR.AppFramework.ID("{CF26B9BE-0BCA-45E4-BB23-49733D1E7D13}"),
             SYTANOR.AppFramework.Caption("Pricing Disclaimer Content Link (URL)"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PricingDisclaimerContentLink() As SYTANOR.AppFramework.StringProperty
                Get
                    Return _PricingDisclaimerContentLink
                End Get
                Set(ByVal value As SYTANOR.AppFramework.StringProperty)
                    _PricingDisclaimerContentLink = value
                End Set
            End Property

            ''' <summary>
            ''' The body is the only MultiLineStringProperty in the class and the only initializer
            ''' created without constructor arguments. Whatever starting value it has therefore
            ''' comes from that type, not from this file.
            ''' </summary>
            Private _PricingDisclaimerContentBody As SYTANOR.AppFramework.MultiLineStringProperty = New SYTANOR.AppFramework.MultiLineStringProperty

            ''' <summary>
            ''' This property alone carries a ResourceKey attribute, naming a backslash-separated
            ''' HTML path. Its caption marks the body as HTML, while the content link above holds a
            ''' URL, so the two disclaimer content settings hold different kinds of text.
            ''' </summary>
            <SYTANOR.AppFramework.Ordinal(26),
             SYTANOR.AppFramework.ID("{E5A4674C-DF0F-494D-942F-A81B4009FBA3}"),
             SYTANOR.AppFramework.Caption("Pricing Disclaimer Content Body (HTML)"),
             SYTANOR.AppFramework.ResourceKey("Content\PricingDisclaimer.html"),
             SYTANOR.AppFramework.AccessAttribute(SYTANOR.AppFramework.AccessLevel.Development)>
            Public Property PricingDisclaimerContentBody() As SYTANOR.AppFramework.MultiLineStringProperty
                Get
                    Return _PricingDisclaimerContentBody
                End Get
                Set(ByVal value As SYTANOR.AppFramework.MultiLineStringProperty)
                    _PricingDisclaimerContentBody = value
                End Set
            End Property

        End Class

    End Class

End Class
End Namespace
