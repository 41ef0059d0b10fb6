' Declares part of a settings tree using nested partial classes, each inheriting
' MetaStoreContainer: AppSettings holds SystemSettingsNode and ViewSettingsNode, and
' ViewSettingsNode holds one child node per app view. Each setting is a typed property object
' (string, multi-line string, color, boolean or image). Attributes tag each setting with a
' GUID-string ID, a caption, an access level and an ordinal. The code here carries only data and
' metadata, with no methods. Defaults come from property initializers, so each new instance of a
' node class gets its own property objects holding the built-in values.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework

    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class SystemSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class FirebaseAnalyticsNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' This property has no initializer, so it is Nothing on a new
                ''' FirebaseAnalyticsNode until something assigns it. Its access level is Standard,
                ''' unlike the Basic level used by every coupon setting below.
                ''' </summary>
                <CaptionAttribute("Google-Services.json"), IDAttribute("{151224E4-018B-4DFE-AB45-055361503232}"), AccessAttribute(AccessLevel.Standard), OrdinalAttribute(3)>
                Public Property FirebaseAnalyticsGoogleServicesJson As MultiLineStringProperty

            End Class

        End Class

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' None of these child-node properties has an initializer, so each starts as Nothing.
            ''' Each node gets its label from the caption string and is identified by its ID string.
            ''' </summary>
            <IDAttribute("{690B7F66-66B5-4536-93C9-5B10BD8A695D}"), CaptionAttribute("Coupons")>
            Public Property Coupons As ViewSettingsCouponsNode

            <IDAttribute("{89E95BCA-8066-41D5-8AD3-4725B0E4AE0F}"), CaptionAttribute("Feedback")>
            Public Property Feedback As ViewSettingsFeedbackNode

            ''' <summary>
            ''' General is the only child node in this class given an OrdinalAttribute; the other
            ''' nodes carry only an ID and a caption. Its two attribute lists are joined by the line
            ''' continuation.
            ''' </summary>
            <OrdinalAttribute(1)> _
            <IDAttribute("{704A74E8-F089-4D94-AE57-2398B65C4AA5}"), CaptionAttribute("General")>
            Public Property General As ViewSettingsGeneralNode

            <IDAttribute("{D997F3E1-F680-4AE1-A8FB-9277168F40ED}"), CaptionAttribute("Gift Cards")>
            Public Property GiftCards As ViewSettingsGiftCardsNode

            <IDAttribute("{2CE80F96-ADE5-4D3C-BED1-16174FDDC614}"), CaptionAttribute("Help")>
            Public Property Help As ViewSettingsHelpNode

            <IDAttribute("{55E8363C-F9E9-47D8-9949-8C3AFB5C2977}"), CaptionAttribute("Kiosk")>
            Public Property Kiosk As ViewSettingsKioskNode

            <IDAttribute("{0E9D96FE-35A1-480B-AE10-FABDB75689FF}"), CaptionAttribute("Locker Drop Off")>
            Public Property LockerDropOff As ViewSettingsLockerDropOffNode

            <IDAttribute("{18AF3ED5-82DE-466C-A57B-FF0818F9EC98}"), CaptionAttribute("Login")>
            Public Property Login As ViewSettingsLoginNode

            <IDAttribute("{32E448D9-8EF5-4BCE-9F8D-3B2C2E37E19A}"), CaptionAttribute("Menu")>
            Public Property Menu As ViewSettingsMenuNode

            <IDAttribute("{35D2EBF9-481D-4964-AE09-8F79F5CB8669}"), CaptionAttribute("On My Way")>
            Public Property OnMyWay As ViewSettingsOnMyWayNode

            <IDAttribute("{4D33A16B-F41D-4C26-91D1-A83762682D09}"), CaptionAttribute("Orders")>
            Public Property Orders As ViewSettingsOrdersNode

            <IDAttribute("{C8184D72-7D02-4796-A498-080AD8F4E271}"), CaptionAttribute("Pricing")>
            Public Property Pricing As ViewSettingsPricingNode

            <IDAttribute("{6988428D-015D-4D91-A61D-2D1C9207A183}"), CaptionAttribute("Profile")>
            Public Property Profile As ViewSettingsProfileNode

            <IDAttribute("{23EDC620-3872-407D-942E-C08A60F8C8D6}"), CaptionAttribute("Referral")>
            Public Property Referral As ViewSettingsReferralNode

            <IDAttribute("{2FE27940-DAAC-4E17-B614-E24728939E32}"), CaptionAttribute("Route Pickup")>
            Public Property RoutePickup As ViewSettingsRoutePickupNode

            <IDAttribute("{F5F9C2DD-69FC-420F-8DB4-CAD53D4C04F9}"), CaptionAttribute("Signup")>
            Public Property Signup As ViewSettingsSignupNode

            <IDAttribute("{69F5FC43-3BA4-483D-95CD-CA51650F4462}"), CaptionAttribute("Stores")>
            Public Property Stores As ViewSettingsStoresNode

            ''' <summary>
            ''' The eighteen child-node properties are declared in alphabetical order of name, and
            ''' apart from General's ordinal nothing here sets a different order.
            ''' </summary>
            <IDAttribute("{BE9C0283-9B68-4B1C-B384-AEAC28F5EFF1}"), CaptionAttribute("Welcome")>
            Public Property Welcome As ViewSettingsWelcomeNode

            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Partial Public Class ViewSettingsCouponsNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' The enclosing class is hidden from IntelliSense by EditorBrowsable(Never), but
                ''' it stays Public, so the Coupons property above still exposes it. Ordinals in
                ''' this class run 1 to 17 in declaration order, with no gaps or repeats. The first
                ''' StringProperty constructor argument holds the built-in text, e.g. "Coupons" for
                ''' the view title.
                ''' </summary>
                <CaptionAttribute("View Title"), IDAttribute("{A080CCE7-A7CD-4F80-9BEE-AA6F3E3C153D}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(1)>
                Public Property ViewTitle As StringProperty = New StringProperty("Coupons", Nothing, False)

                <CaptionAttribute("Redeem Coupon Button Caption"), IDAttribute("{F50FFF8D-2BFF-4FEC-8474-99B55E0009E8}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(2)>
                Public Property RedeemCouponButtonCaption As StringProperty = New StringProperty("REDEEM COUPON", Nothing, False)

                <CaptionAttribute("Redeem Coupon Popup Title"), IDAttribute("{94840F06-97DF-46F7-90FE-A3BD5B0A63FC}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(3)>
                Public Property RedeemCouponPopupTitle As StringProperty = New StringProperty("Coupon Redeemed", Nothing, False)

                <CaptionAttribute("Redeem Coupon Popup Message"), IDAttribute("{3E55329A-9009-4304-923F-C5825E5E7C2C}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(4)>
                Public Property RedeemCouponPopupMessage As StringProperty = New StringProperty("The coupon has been applied to your account.", Nothing, False)

                ''' <summary>
                ''' This uses "As New", which in Visual Basic creates the instance just as the "=
                ''' New" form used by the string settings does. The default color is
                ''' DALTETECColor.Red.
                ''' </summary>
                <CaptionAttribute("Coupon Caption Color"), IDAttribute("{C917E293-9E47-46DB-A6BB-EE77756C289C}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(5)>
                Public Property CouponCaptionColor As New ColorProperty(DALTETECColor.Red, "", False)

                ''' <summary>
                ''' Unlike the other coupon settings, this image has no initializer and is Nothing
                ''' on a new node. It is also the only setting in this class with a "DPI" tag and a
                ''' resource key, "Coupons\CouponPlaceholder".
                ''' </summary>
                <CaptionAttribute("Coupon Placeholder Image"), IDAttribute("{A36983BA-C4CE-46C6-B314-0E0EBAF04839}"), OrdinalAttribute(6), TagAttribute("DPI"), AccessAttribute(AccessLevel.Basic), ResourceKeyAttribute("Coupons\CouponPlaceholder")>
                Public Property CouponPlaceholderImage As ImageProperty

                ''' <summary>
                ''' Defaults to True. The title and message at ordinals 8 and 9 hold the text for
                ''' this popup, so changing this flag leaves those two values in place either way.
                ''' </summary>
                <CaptionAttribute("Show No Coupons Available Popup"), IDAttribute("{B908D2EE-A524-4626-B244-0B0EB3065674}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(7)>
                Public Property ShowNoCouponsAvailablePopup As New BooleanProperty(True, "", False)

                <CaptionAttribute("No Coupons Available Popup Title"), IDAttribute("{F51EA159-6B63-40E0-A3D1-29BD7FA63D98}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(8)>
                Public Property NoCouponsAvailablePopupTitle As StringProperty = New StringProperty("Sorry!", Nothing, False)

                <CaptionAttribute("No Coupons Available Popup Message"), IDAttribute("{EA8BE152-EB80-4FD4-A24B-6EFD66E5797D}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(9)>
                Public Property NoCouponsAvailablePopupMessage As StringProperty = New StringProperty("There are no coupons available at this time but please check back!", Nothing, False)

                <CaptionAttribute("Available Coupons Tab Title"), IDAttribute("{20B4FE1B-5D5B-451D-96D9-345D4C9E5E61}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(10)>
                Public Property AvailableCouponsTabTitle As StringProperty = New StringProperty("Available", Nothing, False)

                <CaptionAttribute("Redeemed Coupons Tab Title"), IDAttribute("{51EDE77F-DB3E-4F93-8711-FE8AEC00A513}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(11)>
                Public Property RedeemedCouponsTabTitle As StringProperty = New StringProperty("Redeemed", Nothing, False)

                ''' <summary>
                ''' Defaults to False and is paired with the redeemed tab title at ordinal 11. The
                ''' available tab title at ordinal 10 has no matching hidden flag here.
                ''' </summary>
                <CaptionAttribute("Redeemed Coupons Tab Hidden"), IDAttribute("{0DD5BC18-96D1-4FD0-8B50-921695C66F76}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(12)>
                Public Property RedeemedCouponsTabHidden As New BooleanProperty(False, "", False)

                ''' <summary>
                ''' Defaults to True. The prompt, button caption and popup title and message at
                ''' ordinals 14 to 17 are the text settings that go with promo codes.
                ''' </summary>
                <CaptionAttribute("Promo Code Enabled"), IDAttribute("{474A7CCC-C47F-4119-8169-128B6B427CF9}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(13)>
                Public Property PromoCodeEnabled As BooleanProperty = New BooleanProperty(True, "", False)

                <CaptionAttribute("Promo Code Prompt Message"), IDAttribute("{7DCDF67F-8879-4991-9CEF-2851CB24F979}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(14)>
                Public Property PromoCodePromptMessage As StringProperty = New StringProperty("Please enter your promo code", Nothing, False)

                <CaptionAttribute("Redeem Promo Code Button Caption"), IDAttribute("{99588E02-87C0-43DF-AC4A-C15A4AA540CE}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(15)>
                Public Property RedeemPromoCodeButtonCaption As StringProperty = New StringProperty("REDEEM PROMO CODE", Nothing, False)

                <CaptionAttribute("Redeem Promo Code Popup Title"), IDAttribute("{4E47C2A9-6E2E-449F-99AB-43EDBBBD0864}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(16)>
                Public Property RedeemPromoCodePopupTitle As StringProperty = New StringProperty("Promo Code Redeemed", Nothing, False)

                ''' <summary>
                ''' This is the last setting in the class, with the highest ordinal, 17. Every
                ''' setting in this class has its own GUID string and its own ordinal, so a coupon
                ''' setting added after this one would take ordinal 18 and a new GUID string to keep
                ''' both distinct.
                ''' </summary>
                <CaptionAttribute("Redeem Promo Code Popup Message"), IDAttribute("{5D4346EB-9E0D-4BC5-8F7E-24C8692ACD0A}"), AccessAttribute(AccessLevel.Basic), OrdinalAttribute(17)>
                Public Property RedeemPromoCodePopupMessage As StringProperty = New StringProperty("The promo code has been applied to your account.", Nothing, False)

            End Class

        End Class

    End Class

End Namespace
