' Declares part of the mobile client's settings tree: a login node and a menu node nested inside
' the view settings node, each a MetaStoreContainer. Every setting is a typed property object
' (string, boolean, font, color or image) marked with a caption, an ordinal, a GUID identifier and
' a private access level. The menu node's constructor first creates each menu setting with a
' built-in default value. It then calls SetValueAsEmpty on the caption, greeting and menu-item
' font and color settings at ValueLevel.Default. Option Strict Off lets this file use late binding
' and implicit narrowing conversions.
Option Strict Off

Imports SPOT.AppFramework
Imports SPOT.Mobile.Client.AppFramework

Namespace SPOT.Mobile.Client.AppFramework

    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsLoginNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Ordinals in the login node run 24 through 29, one for each of the six
                ''' properties, in declaration order. Each property also carries a distinct GUID in
                ''' IDAttribute, so neither the ordinal nor the identifier is shared between two
                ''' settings.
                ''' </summary>
                <CaptionAttribute("Send Code Success Message")>
                <OrdinalAttribute(24)>
                <IDAttribute("{D1880C1A-6799-4018-AC62-85FF9486C2AA}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property SendCodeSuccessMessage As StringProperty

                <CaptionAttribute("Enter Confirmation Code Title")>
                <OrdinalAttribute(25)>
                <IDAttribute("{875DE24A-0E43-44D7-A677-2F99639A1132}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property EnterConfirmationCodeTitle As StringProperty

                <CaptionAttribute("Submit Button Caption")>
                <OrdinalAttribute(26)>
                <IDAttribute("{B521A854-9C93-4639-844C-62C8D5DFC951}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property SubmitButtonCaption As StringProperty

                ''' <summary>
                ''' LocalAuthenticationAutoStartup and AllowLoginWithoutEmail are the only
                ''' BooleanProperty settings in the login node. Its other four settings are
                ''' StringProperty texts.
                ''' </summary>
                <CaptionAttribute("Local Authentication Auto Startup")>
                <OrdinalAttribute(27)>
                <IDAttribute("{5C1E871C-607F-44CB-AC9C-E946F0781A6F}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property LocalAuthenticationAutoStartup As BooleanProperty

                <CaptionAttribute("Allow Login Without Email")>
                <OrdinalAttribute(28)>
                <IDAttribute("{BF41F5D9-F95A-49F9-A2FC-8C9FADF706F1}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property AllowLoginWithoutEmail As BooleanProperty

                <CaptionAttribute("Enter Email Address Title")>
                <OrdinalAttribute(29)>
                <IDAttribute("{4B2037C9-05BA-4743-861C-C0D0A39143A3}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property EnterEmailAddressTitle As StringProperty
            End Class

            Partial Public Class ViewSettingsMenuNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Builds the defaults in two passes. First, each setting is assigned a new
                ''' property object holding a literal value. Then the font and color settings are
                ''' passed to SetValueAsEmpty. The second pass acts on the objects created in the
                ''' first, so it must come after those assignments.
                ''' </summary>
                Public Sub New()
                    ' The MetaStoreContainer constructor runs before any menu setting is assigned.
                    MyBase.New()

                    ' Image defaults name their assets by backslash-separated relative paths, such
                    ' as Intro\YourDryCleaner or Menu\Profile. Every image in this constructor
                    ' passes 0 and 0 as its last two arguments.
                    Me.MenuImage = New ImageProperty("Intro\YourDryCleaner", 0, 0)
                    ' Every string default in this constructor passes Nothing and False after its
                    ' text. Font, color and boolean defaults pass an empty string and False
                    ' instead.
                    Me.MenuCaption = New StringProperty("MY DRYCLEANER!", Nothing, False)
                    ' Font and color defaults are chosen from members of DALTETECFonts and
                    ' DALTETECColor rather than from literal values.
                    Me.MenuCaptionFont = New FontProperty(DALTETECFonts.MenuTitleBold, "", False)
                    Me.MenuCaptionColor = New ColorProperty(DALTETECColor.DarkBlue, "", False)
                    Me.MenuItemIconColor = New ColorProperty(DALTETECColor.DarkBlue, "", False)
                    Me.MenuItemCaptionFont = New FontProperty(DALTETECFonts.FieldTextSemibold, "", False)
                    Me.MenuItemCaptionColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                    ' The three greetings share one shape: a fixed phrase followed by a single {0}
                    ' placeholder. Each greeting has its own font and color, but all three use
                    ' MenuSubtitle and DarkGray.
                    Me.GoodMorningCaption = New StringProperty("Good Morning {0}", Nothing, False)
                    Me.GoodMorningCaptionFont = New FontProperty(DALTETECFonts.MenuSubtitle, "", False)
                    Me.GoodMorningCaptionColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                    Me.GoodAfternoonCaption = New StringProperty("Good Afternoon {0}", Nothing, False)
                    Me.GoodAfternoonCaptionFont = New FontProperty(DALTETECFonts.MenuSubtitle, "", False)
                    Me.GoodAfternoonCaptionColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                    Me.GoodEveningCaption = New StringProperty("Good Evening {0}", Nothing, False)
                    Me.GoodEveningCaptionFont = New FontProperty(DALTETECFonts.MenuSubtitle, "", False)
                    Me.GoodEveningCaptionColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                    Me.ProfileIcon = New ImageProperty("Menu\Profile", 0, 0)
                    Me.ProfileCaption = New StringProperty("Profile", Nothing, False)
                    ' Each optional menu entry pairs an Enabled flag with an icon and a caption.
                    ' Every flag starts True except KioskEnabled, which is the only one created
                    ' False. Profile, Help and Log Out are given an icon and a caption but no
                    ' Enabled flag here.
                    Me.OnMyWayEnabled = New BooleanProperty(True, "", False)
                    Me.OnMyWayIcon = New ImageProperty("Menu\OnMyWay", 0, 0)
                    Me.OnMyWayCaption = New StringProperty("On My Way", Nothing, False)
                    Me.PickupRequestEnabled = New BooleanProperty(True, "", False)
                    Me.PickupRequestIcon = New ImageProperty("Menu\RoutePickup", 0, 0)
                    Me.PickupRequestCaption = New StringProperty("Pickup Request", Nothing, False)
                    ' Pickup request has two warning texts. One is named for the NoCCOFOrAr case,
                    ' and the other is for a missing delivery address.
                    Me.PickupRequestWarningForNoCCOFOrAr = New StringProperty("This option is unavailable without a valid Credit Card on File. You may enter one via your Customer Profile.", Nothing, False)
                    Me.PickupRequestWarningForNoDeliveryAddress = New StringProperty("This option is unavailable without a valid delivery address. You may enter one via your Customer Profile.", Nothing, False)
                    Me.LockerDropOffEnabled = New BooleanProperty(True, "", False)
                    Me.LockerDropOffIcon = New ImageProperty("Menu\LockerDropOff", 0, 0)
                    Me.LockerDropOffCaption = New StringProperty("Place Locker Order", Nothing, False)
                    ' This holds the same text as PickupRequestWarningForNoCCOFOrAr but is a
                    ' separate StringProperty instance, so editing one default leaves the other
                    ' unchanged. Locker drop-off has no delivery-address warning of its own.
                    Me.LockerDropOffWarningForNoCCOFOrAr = New StringProperty("This option is unavailable without a valid Credit Card on File. You may enter one via your Customer Profile.", Nothing, False)
                    Me.MyOrdersEnabled = New BooleanProperty(True, "", False)
                    Me.MyOrdersIcon = New ImageProperty("Menu\Orders", 0, 0)
                    Me.MyOrdersCaption = New StringProperty("My Orders", Nothing, False)
                    Me.CouponsEnabled = New BooleanProperty(True, "", False)
                    Me.CouponsIcon = New ImageProperty("Menu\Coupons", 0, 0)
                    Me.CouponsCaption = New StringProperty("Coupons", Nothing, False)
                    Me.KioskEnabled = New BooleanProperty(False, "", False)
                    Me.KioskIcon = New ImageProperty("Menu\Kiosk", 0, 0)
                    Me.KioskCaption = New StringProperty("Kiosk", Nothing, False)
                    Me.GiftCardsEnabled = New BooleanProperty(True, "", False)
                    Me.GiftCardsIcon = New ImageProperty("Menu\GiftCards", 0, 0)
                    Me.GiftCardsCaption = New StringProperty("Gift Cards", Nothing, False)
                    Me.ReferAFriendEnabled = New BooleanProperty(True, "", False)
                    Me.ReferAFriendIcon = New ImageProperty("Menu\Referral", 0, 0)
                    Me.ReferAFriendCaption = New StringProperty("Refer a Friend", Nothing, False)
                    Me.PricingEnabled = New BooleanProperty(True, "", False)
                    Me.PricingIcon = New ImageProperty("Menu\Pricing", 0, 0)
                    Me.PricingCaption = New StringProperty("Pricing", Nothing, False)
                    Me.HelpIcon = New ImageProperty("Menu\Help", 0, 0)
                    Me.HelpCaption = New StringProperty("Help", Nothing, False)
                    Me.LogOutIcon = New ImageProperty("Menu\Logout", 0, 0)
                    Me.LogOutCaption = New StringProperty("Log Out", Nothing, False)
                    Me.CCOFExpiredWarning = New StringProperty("Your сredit сard is about to expire or already expired. Please update your сredit сard details.", Nothing, False)

                    ' Only font and color settings go through SetValueAsEmpty. Captions, images,
                    ' greetings and Enabled flags keep the values assigned above. Each call passes
                    ' ValueLevel.Default and two empty strings.
                    Me.MenuCaptionFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.MenuCaptionColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    
                    Me.MenuCaptionFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.MenuCaptionColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)

                    ' The greeting styles are reset in matching font and color pairs, in the same
                    ' morning, afternoon, evening order used when they were assigned.
                    Me.GoodMorningCaptionFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.GoodMorningCaptionColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.GoodAfternoonCaptionFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.GoodAfternoonCaptionColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.GoodEveningCaptionFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.GoodEveningCaptionColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    ' The menu-item caption font, caption color and icon color go through the same
                    ' reset as the menu caption and greeting styles. This gives nine distinct font
                    ' and color settings the same treatment.
                    Me.MenuItemCaptionFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.MenuItemCaptionColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    Me.MenuItemIconColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                End Sub

                ''' <summary>
                ''' In the menu node, ordinals count up from 1 in declaration order, with MenuImage
                ''' at 1 and GoodAfternoonCaptionColor at 13. MenuImage is the only property in this
                ''' file tagged with TagAttribute, which carries the value DPI.
                ''' </summary>
                <CaptionAttribute("Menu Image")>
                <OrdinalAttribute(1)>
                <IDAttribute("{3BB7C609-4946-4EEA-868E-9373FC677217}")>
                <TagAttribute("DPI")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property MenuImage As ImageProperty

                ''' <summary>
                ''' MenuCaption is the only plain text setting among ordinals 1 to 7. Its neighbours
                ''' are the image, font and color settings that style the menu header and items.
                ''' </summary>
                <CaptionAttribute("Menu Caption")>
                <OrdinalAttribute(2)>
                <IDAttribute("{409E9D6F-7DAA-4A5A-A68D-C3DE063CF4F7}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property MenuCaption As StringProperty

                <CaptionAttribute("Menu Caption Font")>
                <OrdinalAttribute(3)>
                <IDAttribute("{B385C60D-11FB-481A-83EE-ED58A2E02ED3}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property MenuCaptionFont As FontProperty

                <CaptionAttribute("Menu Caption Color")>
                <OrdinalAttribute(4)>
                <IDAttribute("{4799D664-2625-4A18-8C78-9ADEF86F3FBA}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property MenuCaptionColor As ColorProperty

                ''' <summary>
                ''' The menu items share one icon color, one caption font and one caption color
                ''' across every entry. No style setting here belongs to a single menu item.
                ''' </summary>
                <CaptionAttribute("Menu Item Icon Color")>
                <OrdinalAttribute(5)>
                <IDAttribute("{64CFCB01-C49D-46B9-A211-6DF5B07FAC23}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property MenuItemIconColor As ColorProperty

                <CaptionAttribute("Menu Item Caption Font")>
                <OrdinalAttribute(6)>
                <IDAttribute("{9F99B132-DFE0-4037-BFD4-2FB3376BE637}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property MenuItemCaptionFont As FontProperty

                <CaptionAttribute("Menu Item Caption Color")>
                <OrdinalAttribute(7)>
                <IDAttribute("{E70FE462-6B43-42BC-B152-82712F830A36}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property MenuItemCaptionColor As ColorProperty

                ''' <summary>
                ''' Greeting settings come in caption, font and color triples, in ordinal order: 8
                ''' to 10 for morning and 11 to 13 for afternoon. Each caption's default keeps its
                ''' {0} placeholder.
                ''' </summary>
                <CaptionAttribute("Good Morning Caption")>
                <OrdinalAttribute(8)>
                <IDAttribute("{C7EA9A9D-A5DC-49FB-91AA-FFDE0F4575E8}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property GoodMorningCaption As StringProperty

                <CaptionAttribute("Good Morning Caption Font")>
                <OrdinalAttribute(9)>
                <IDAttribute("{0E7A4DC2-931A-4AD0-BA76-12349EE19E83}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property GoodMorningCaptionFont As FontProperty

                <CaptionAttribute("Good Morning Caption Color")>
                <OrdinalAttribute(10)>
                <IDAttribute("{167FF4E6-913C-467C-A091-98D03B37C726}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property GoodMorningCaptionColor As ColorProperty

                ''' <summary>
                ''' The afternoon triple mirrors the morning one. Its caption, font and color follow
                ''' at ordinals 11, 12 and 13, each with its own GUID.
                ''' </summary>
                <CaptionAttribute("Good Afternoon Caption")>
                <OrdinalAttribute(11)>
                <IDAttribute("{11330778-F53B-4FE0-B8EF-97E6EC477418}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property GoodAfternoonCaption As StringProperty

                <CaptionAttribute("Good Afternoon Caption Font")>
                <OrdinalAttribute(12)>
                <IDAttribute("{14173129-7EA1-4FA3-94A1-3C0ACBF56553}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property GoodAfternoonCaptionFont As FontProperty

                <CaptionAttribute("Good Afternoon Caption Color")>
                <OrdinalAttribute(13)>
                <IDAttribute("{68802AD2-9AE5-402B-9F02-3656FACC579D}")>
                <AccessAttribute(AccessLevel.Private)>
                Public Property GoodAfternoonCaptionColor As ColorProperty
            End Class
        End Class
        
    End Class

End Namespace
