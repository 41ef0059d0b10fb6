' Defines configurable view settings for the mobile client as nested containers under
' AppSettings.ViewSettingsNode: coupon date titles, general branding and styling, and feedback
' screen text. Each setting is a typed property object (string, color, image, font or boolean). It
' is exposed through a public property that carries ordinal, GUID, caption and access metadata.
' The general node's constructor fills most of its settings with defaults, while the feedback node
' sets its defaults through property initializers. Accessors are plain get/set pairs over backing
' fields, so each value is simply held by the container instance and can be replaced.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsCouponsNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Backing fields for the three coupon date captions. Nothing in this class
                ''' declaration assigns them, so they read as Nothing until a value is set through
                ''' the properties.
                ''' </summary>
                Private _RedeemedDateTitle As StringProperty
                Private _AwardedDateTitle As StringProperty
                Private _ExpiredDateTitle As StringProperty

                ''' <summary>
                ''' Ordinals in this node run from 18 to 20, while the general and feedback nodes
                ''' number from 1. Each setting pairs its ordinal with its own GUID identifier and
                ''' display caption.
                ''' </summary>
                <Ordinal(18),
                 ID("{60AA4729-8A1C-44FD-A754-9B9276D7EABF}"),
                 Caption("Redeemed Date Title"),
                 Access(AccessLevel.ReadWrite)>
                Public Property RedeemedDateTitle As StringProperty
                    Get
                        Return _RedeemedDateTitle
                    End Get
                    Set(value As StringProperty)
                        ' The setter stores the value directly, with no validation or
                        ' notification, so Nothing is accepted and silently replaces any earlier
                        ' value.
                        _RedeemedDateTitle = value
                    End Set
                End Property

                ''' <summary>
                ''' Same accessor pattern as the redeemed title, one ordinal later.
                ''' </summary>
                <Ordinal(19),
                 ID("{90E7790D-3953-4C8D-924D-32917CEC0216}"),
                 Caption("Awarded Date Title"),
                 Access(AccessLevel.ReadWrite)>
                Public Property AwardedDateTitle As StringProperty
                    Get
                        Return _AwardedDateTitle
                    End Get
                    Set(value As StringProperty)
                        _AwardedDateTitle = value
                    End Set
                End Property

                ''' <summary>
                ''' Last coupon setting at ordinal 20, with the same plain get/set behaviour.
                ''' </summary>
                <Ordinal(20),
                 ID("{15E4C01B-A24D-4D71-9718-820017B83BBC}"),
                 Caption("Expired Date Title"),
                 Access(AccessLevel.ReadWrite)>
                Public Property ExpiredDateTitle As StringProperty
                    Get
                        Return _ExpiredDateTitle
                    End Get
                    Set(value As StringProperty)
                        _ExpiredDateTitle = value
                    End Set
                End Property

            End Class

            Partial Public Class ViewSettingsGeneralNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Backing fields for the general node. The constructor below fills all of them
                ''' except the company name, background image and large splash logo, which stay
                ''' Nothing unless assigned after construction.
                ''' </summary>
                Private _CompanyName As StringProperty
                Private _PrimaryColor As ColorProperty
                Private _SecondaryColor As ColorProperty
                Private _BackgroundImage As ImageProperty
                Private _CompanyLogo As ImageProperty
                Private _LargeSplashScreenLogo As ImageProperty
                Private _ViewBorderColor As ColorProperty
                Private _ViewShadowColor As ColorProperty
                Private _ViewSectionSeparatorColor As ColorProperty
                Private _ViewTitleFont As FontProperty
                Private _ViewTitleFontBold As FontProperty
                Private _ViewSubtitleFont As FontProperty
                Private _ViewSubtitleFontBold As FontProperty
                Private _MainTitleFont As FontProperty

                ''' <summary>
                ''' Establishes defaults by assigning through the public properties rather than the
                ''' fields. Each setting therefore starts populated with a built-in color, font,
                ''' image resource path or flag.
                ''' </summary>
                Public Sub New()
                    ' Primary and secondary colors use named palette members. The trailing empty
                    ' string and False arguments repeat unchanged for every color, font and
                    ' boolean default in this constructor.
                    PrimaryColor = New ColorProperty(DALTETECColor.DarkBlue, "", False)
                    SecondaryColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                    ' Image defaults name a resource path of the form folder\name and pass 0 for
                    ' both numeric arguments. Every image assigned below uses the same shape.
                    CompanyLogo = New ImageProperty("General\CompanyLogo", 0, 0)
                    ' Border and shadow share one raw value, while the separator uses a different
                    ' raw value. Each is cast to DALTETECColor instead of naming a member.
                    ViewBorderColor = New ColorProperty(CType(&HB5B5B5, DALTETECColor), "", False)
                    ViewShadowColor = New ColorProperty(CType(&HB5B5B5, DALTETECColor), "", False)
                    ViewSectionSeparatorColor = New ColorProperty(CType(&HB2B2B2, DALTETECColor), "", False)
                    ' Each font default comes from the matching DALTETECFonts member. Plain and
                    ' bold variants are therefore separate settings and can be changed
                    ' independently.
                    ViewTitleFont = New FontProperty(DALTETECFonts.ViewTitle, "", False)
                    ViewTitleFontBold = New FontProperty(DALTETECFonts.ViewTitleBold, "", False)
                    ViewSubtitleFont = New FontProperty(DALTETECFonts.ViewSubtitle, "", False)
                    ViewSubtitleFontBold = New FontProperty(DALTETECFonts.ViewSubtitleBold, "", False)
                    MainTitleFont = New FontProperty(DALTETECFonts.MainTitle, "", False)
                    MainTitleFontBold = New FontProperty(DALTETECFonts.MainTitleBold, "", False)
                    MainSubtitleFont = New FontProperty(DALTETECFonts.MainSubtitle, "", False)
                    MainSubtitleFontBold = New FontProperty(DALTETECFonts.MainSubtitleBold, "", False)
                    MenuTitleFont = New FontProperty(DALTETECFonts.MenuTitle, "", False)
                    MenuTitleFontBold = New FontProperty(DALTETECFonts.MenuTitleBold, "", False)
                    MenuSubtitleFont = New FontProperty(DALTETECFonts.MenuSubtitle, "", False)
                    ' The navigation bar gradient runs from the first colour to the second. Both
                    ' defaults are raw colour values cast to DALTETECColor rather than named
                    ' members.
                    NavigationBarBackgroundGradientColor1 = New ColorProperty(CType(&H177D2, DALTETECColor), "", False)
                    NavigationBarBackgroundGradientColor2 = New ColorProperty(CType(&H59A0, DALTETECColor), "", False)
                    ' The navigation bar foreground defaults to White, independently of the two
                    ' gradient stops.
                    NavigationBarForeColor = New ColorProperty(DALTETECColor.White, "", False)
                    ' Navigation and editing icons default to resources under the General folder,
                    ' overlay images under Overlay, and the pin under Map.
                    BackButtonIcon = New ImageProperty("General\BackButton", 0, 0)
                    ForwardButtonIcon = New ImageProperty("General\ForwardButton", 0, 0)
                    ExpandButtonIcon = New ImageProperty("General\ArrowExpand", 0, 0)
                    CollapseButtonIcon = New ImageProperty("General\ArrowCollapse", 0, 0)
                    MenuIcon = New ImageProperty("General\Menu", 0, 0)
                    EditIcon = New ImageProperty("General\Edit", 0, 0)
                    DoneIcon = New ImageProperty("General\Done", 0, 0)
                    ' Both overlay stops are Black; the first gets alpha 0.8 and the second 0.6,
                    ' so the two ends differ only in transparency.
                    OverlayBackgroundGradientColor1 = New ColorProperty(DALTETECColor.Black.WithAlpha(0.8), "", False)
                    OverlayBackgroundGradientColor2 = New ColorProperty(DALTETECColor.Black.WithAlpha(0.6), "", False)
                    OverlayArrowImage = New ImageProperty("Overlay\Arrow", 0, 0)
                    OverlayBorderImage = New ImageProperty("Overlay\Border", 0, 0)
                    MapPin = New ImageProperty("Map\Pin", 0, 0)
                    ' EmptyString wraps an empty string and passes Nothing as its second argument,
                    ' like the StringProperty defaults in the feedback node and unlike the color,
                    ' font and boolean defaults here.
                    EmptyString = New StringProperty("", Nothing, False)
                    ' Both Disable switches default to False, so neither validation is turned off
                    ' on a fresh instance. Switching from counter to route defaults to True.
                    DisableAddressValidation = New BooleanProperty(False, "", False)
                    DisableMobilePhoneNumberValidation = New BooleanProperty(False, "", False)
                    AllowSwitchingFromCounterToRoute = New BooleanProperty(True, "", False)
                End Sub

                <Ordinal(1),
                 ID("{6A2E3D1F-6E99-4A68-B55E-11E811C05719}"),
                 Caption("Company Name"),
                 Access(AccessLevel.ReadWrite)>
                Public Property CompanyName As StringProperty
                    Get
                        ' Returns Nothing on a new instance because the constructor does not
                        ' assign a company name.
                        Return _CompanyName
                    End Get
                    Set(value As StringProperty)
                        _CompanyName = value
                    End Set
                End Property

                <Ordinal(2),
                 ID("{36F836B5-F3FA-44E9-A9A7-7DE1382DFCFC}"),
                 Caption("Primary Color"),
                 Access(AccessLevel.ReadWrite)>
                Public Property PrimaryColor As ColorProperty
                    Get
                        Return _PrimaryColor
                    End Get
                    Set(value As ColorProperty)
                        ' Replacing the color object discards the DarkBlue default; assigning
                        ' Nothing leaves no primary color at all.
                        _PrimaryColor = value
                    End Set
                End Property

                <Ordinal(3),
                 ID("{988E4C61-91F3-4E6D-8E92-65D24544975F}"),
                 Caption("Secondary Color"),
                 Access(AccessLevel.ReadWrite)>
                Public Property SecondaryColor As ColorProperty
                    Get
                        Return _SecondaryColor
                    End Get
                    Set(value As ColorProperty)
                        _SecondaryColor = value
                    End Set
                End Property

                ''' <summary>
                ''' Unlike the other image settings, its default location comes from the ResourceKey
                ''' attribute rather than an ImageProperty built in the constructor, so the property
                ''' itself starts as Nothing.
                ''' </summary>
                <Ordinal(4),
                 ID("{3EDBA99E-53A9-4C3B-BE1F-524D234B35D9}"),
                 Caption("Background Image"),
                 Access(AccessLevel.ReadWrite),
                 ResourceKey("General\Background")>
                Public Property BackgroundImage As ImageProperty
                    Get
                        Return _BackgroundImage
                    End Get
                    Set(value As ImageProperty)
                        _BackgroundImage = value
                    End Set
                End Property

                ''' <summary>
                ''' This is the only setting here with a Tag attribute. The constructor still gives
                ''' it a General\CompanyLogo default.
                ''' </summary>
                <Ordinal(5),
                 ID("{6CDA738E-8181-4109-B784-8292AE11A369}"),
                 Caption("Logo"),
                 Tag("DPI"),
                 Access(AccessLevel.ReadWrite)>
                Public Property CompanyLogo As ImageProperty
                    Get
                        Return _CompanyLogo
                    End Get
                    Set(value As ImageProperty)
                        _CompanyLogo = value
                    End Set
                End Property

                ''' <summary>
                ''' RequiredSize gives the 1024 by 1024 dimensions stated in the caption.
                ''' ExcludeComponents takes one string holding two names joined by a tilde. No
                ''' default is created, matching the optional caption.
                ''' </summary>
                <Ordinal(6),
                 ID("{1F38AE04-17E0-42A8-96EC-2FE30EA58E2A}"),
                 Caption("(Optional) 1024x1024 Logo for Splash Screen"),
                 RequiredSize(1024, 1024),
                 Access(AccessLevel.ReadWrite),
                 ExcludeComponents("IOS~ANDROID")>
                Public Property LargeSplashScreenLogo As ImageProperty
                    Get
                        Return _LargeSplashScreenLogo
                    End Get
                    Set(value As ImageProperty)
                        _LargeSplashScreenLogo = value
                    End Set
                End Property

                ''' <summary>
                ''' Defaults in the constructor to a raw cast value, the same value the shadow color
                ''' receives.
                ''' </summary>
                <Ordinal(7),
                 ID("{7BFB8AB0-C446-4DDA-B50F-BAE0275E438F}"),
                 Caption("View Border Color"),
                 Access(AccessLevel.ReadWrite)>
                Public Property ViewBorderColor As ColorProperty
                    Get
                        Return _ViewBorderColor
                    End Get
                    Set(value As ColorProperty)
                        ' Changing only this setter leaves the shadow color with its own copy of
                        ' the default, since the two are separate properties.
                        _ViewBorderColor = value
                    End Set
                End Property

                <Ordinal(8),
                 ID("{4F9A2018-3AF3-4E7A-A276-E96D068F5C3A}"),
                 Caption("View Shadow Color"),
                 Access(AccessLevel.ReadWrite)>
                Public Property ViewShadowColor As ColorProperty
                    Get
                        Return _ViewShadowColor
                    End Get
                    Set(value As ColorProperty)
                        _ViewShadowColor = value
                    End Set
                End Property

                ''' <summary>
                ''' The separator default differs from the border and shadow value, so the three can
                ''' be restyled separately.
                ''' </summary>
                <Ordinal(9),
                 ID("{A48AA779-0736-4A5A-900A-2C11477DBEC7}"),
                 Caption("View Section Separator Color"),
                 Access(AccessLevel.ReadWrite)>
                Public Property ViewSectionSeparatorColor As ColorProperty
                    Get
                        Return _ViewSectionSeparatorColor
                    End Get
                    Set(value As ColorProperty)
                        _ViewSectionSeparatorColor = value
                    End Set
                End Property

                ''' <summary>
                ''' The font settings from ordinal 10 through 14 use AccessLevel.ReadWriteConfigure.
                ''' Every other setting in this file uses ReadWrite.
                ''' </summary>
                <Ordinal(10),
                 ID("{4533B549-7900-4441-B995-7C76A5136FC1}"),
                 Caption("View Title Font"),
                 Access(AccessLevel.ReadWriteConfigure)>
                Public Property ViewTitleFont As FontProperty
                    Get
                        Return _ViewTitleFont
                    End Get
                    Set(value As FontProperty)
                        _ViewTitleFont = value
                    End Set
                End Property

                ''' <summary>
                ''' Bold counterpart of the view title font, defaulting to
                ''' DALTETECFonts.ViewTitleBold.
                ''' </summary>
                <Ordinal(11),
                 ID("{16F44D04-6A89-47A7-B7B3-AC8E3F64AFA1}"),
                 Caption("View Title Font Bold"),
                 Access(AccessLevel.ReadWriteConfigure)>
                Public Property ViewTitleFontBold As FontProperty
                    Get
                        Return _ViewTitleFontBold
                    End Get
                    Set(value As FontProperty)
                        _ViewTitleFontBold = value
                    End Set
                End Property

                ''' <summary>
                ''' Subtitle fonts follow the same plain and bold split as the titles, at ordinals
                ''' 12 and 13.
                ''' </summary>
                <Ordinal(12),
                 ID("{2D40FC66-76AA-4B9E-843F-8EAE8D8F0BF5}"),
                 Caption("View Subtitle Font"),
                 Access(AccessLevel.ReadWriteConfigure)>
                Public Property ViewSubtitleFont As FontProperty
                    Get
                        Return _ViewSubtitleFont
                    End Get
                    Set(value As FontProperty)
                        _ViewSubtitleFont = value
                    End Set
                End Property

                <Ordinal(13),
                 ID("{67D70358-3A47-4CEB-AD58-70F69795164C}"),
                 Caption("View Subtitle Font Bold"),
                 Access(AccessLevel.ReadWriteConfigure)>
                Public Property ViewSubtitleFontBold As FontProperty
                    Get
                        Return _ViewSubtitleFontBold
                    End Get
                    Set(value As FontProperty)
                        _ViewSubtitleFontBold = value
                    End Set
                End Property

                ''' <summary>
                ''' Highest ordinal in the general node. Its default is assigned in the constructor
                ''' alongside the other main and menu fonts.
                ''' </summary>
                <Ordinal(14),
                 ID("{567AC150-A1EB-4E05-AF73-80F5CFD68304}"),
                 Caption("Main Title Font"),
                 Access(AccessLevel.ReadWriteConfigure)>
                Public Property MainTitleFont As FontProperty
                    Get
                        Return _MainTitleFont
                    End Get
                    Set(value As FontProperty)
                        ' Stores the font as given; a Nothing value is accepted like every other
                        ' setter here.
                        _MainTitleFont = value
                    End Set
                End Property

            End Class

            ''' <summary>
            ''' Unlike the other two nodes, this class is not partial and uses auto-implemented
            ''' properties with initializers. Each new instance therefore gets its own
            ''' StringProperty defaults without a constructor.
            ''' </summary>
            Public Class ViewSettingsFeedbackNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Each initializer passes the default text followed by Nothing and False, the same
                ''' argument shape as EmptyString in the general node.
                ''' </summary>
                <Ordinal(1),
                 ID("{09D7E585-B38E-4BCC-9BDB-BB1366312763}"),
                 Caption("View Title"),
                 Access(AccessLevel.ReadWrite)>
                Public Property ViewTitle As StringProperty = New StringProperty("Feedback", Nothing, False)

                ''' <summary>
                ''' The default hint text is a short question. Like every default in this node, it
                ''' can be overwritten or set to Nothing through the auto-property setter.
                ''' </summary>
                <Ordinal(2),
                 ID("{43EA1BC0-9977-48C8-9A80-CFD635DE050F}"),
                 Caption("Input Field Hint"),
                 Access(AccessLevel.ReadWrite)>
                Public Property InputFieldHint As StringProperty = New StringProperty("Comments?", Nothing, False)

                ''' <summary>
                ''' The pickup and delivery captions are separate settings at ordinals 3 and 4, with
                ''' defaults Pickup and Delivery.
                ''' </summary>
                <Ordinal(3),
                 ID("{0D1668C7-A88F-4150-BCE2-4AC3BE958E85}"),
                 Caption("Feedback List Pickup Caption"),
                 Access(AccessLevel.ReadWrite)>
                Public Property ListPickupCaption As StringProperty = New StringProperty("Pickup", Nothing, False)

                <Ordinal(4),
                 ID("{1DA53236-16C3-486D-8744-A539C14EA402}"),
                 Caption("Feedback List Delivery Caption"),
                 Access(AccessLevel.ReadWrite)>
                Public Property ListDeliveryCaption As StringProperty = New StringProperty("Delivery", Nothing, False)

                ''' <summary>
                ''' Popup title and message default to fixed English text. They are independent
                ''' properties, so one can be changed without the other.
                ''' </summary>
                <Ordinal(5),
                 ID("{6378CEC4-2023-43FB-8FA4-0C8CC11D5BEF}"),
                 Caption("Feedback Popup Title"),
                 Access(AccessLevel.ReadWrite)>
                Public Property FeedbackPopupTitle As StringProperty = New StringProperty("Thank You For Your Feedback!", Nothing, False)

                <Ordinal(6),
                 ID("{CD7058F2-C7C2-4789-8379-7465E570EA9C}"),
                 Caption("Feedback Popup Message"),
                 Access(AccessLevel.ReadWrite)>
                Public Property FeedbackPopupMessage As StringProperty = New StringProperty("Your feedback has been submitted. Thank you for taking the time!", Nothing, False)
            End Class

        End Class
    End Class
End Namespace
