Imports SPOT.AppFramework
Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer
            Partial Public Class ViewSettingsMenuNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Good Evening Caption
                ''' </summary>
                <Ordinal(14)>
                <ID("{06A4DAD9-D7CA-4B6E-B1D9-348645146A09}")>
                <Caption("Good Evening Caption")>
                <Access(AccessLevel.Customer)>
                Public Property GoodEveningCaption As StringProperty

                ''' <summary>
                ''' Good Evening Caption Font
                ''' </summary>
                <Ordinal(15)>
                <ID("{C42316F0-5B41-4725-9931-9E368E3134C2}")>
                <Caption("Good Evening Caption Font")>
                <Access(AccessLevel.Customer)>
                Public Property GoodEveningCaptionFont As FontProperty

                ''' <summary>
                ''' Good Evening Caption Color
                ''' </summary>
                <Ordinal(16)>
                <ID("{D0C460B5-B195-4B72-B463-6AB8AD308472}")>
                <Caption("Good Evening Caption Color")>
                <Access(AccessLevel.Customer)>
                Public Property GoodEveningCaptionColor As ColorProperty

                ''' <summary>
                ''' Profile Icon
                ''' </summary>
                <Ordinal(17)>
                <ID("{A2A5D7FA-6561-4ED3-825C-EF383DE7A050}")>
                <Caption("Profile Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property ProfileIcon As ImageProperty

                ''' <summary>
                ''' Profile Caption
                ''' </summary>
                <Ordinal(18)>
                <ID("{3A028001-3A84-4786-B45E-463AC6528995}")>
                <Caption("Profile Caption")>
                <Access(AccessLevel.Customer)>
                Public Property ProfileCaption As StringProperty

                ''' <summary>
                ''' On My Way Enabled
                ''' </summary>
                <Ordinal(19)>
                <ID("{6309B811-E96C-4D34-8C65-BECA392C0971}")>
                <Caption("On My Way Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property OnMyWayEnabled As BooleanProperty

                ''' <summary>
                ''' On My Way Icon
                ''' </summary>
                <Ordinal(20)>
                <ID("{8C09C8B0-A6FD-414D-A01C-A590DC19F204}")>
                <Caption("On My Way Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property OnMyWayIcon As ImageProperty

                ''' <summary>
                ''' On My Way Caption
                ''' </summary>
                <Ordinal(21)>
                <ID("{7552690A-84AB-4163-A281-807F6B603773}")>
                <Caption("On My Way Caption")>
                <Access(AccessLevel.Customer)>
                Public Property OnMyWayCaption As StringProperty

                ''' <summary>
                ''' Pickup Request Enabled
                ''' </summary>
                <Ordinal(22)>
                <ID("{75D3A387-5EA2-4178-A531-61FA62B3EA0F}")>
                <Caption("Pickup Request Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property PickupRequestEnabled As BooleanProperty

                ''' <summary>
                ''' Pickup Request Icon
                ''' </summary>
                <Ordinal(23)>
                <ID("{04FD5F2D-16F9-42F3-BDA9-FF8237C98AD1}")>
                <Caption("Pickup Request Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property PickupRequestIcon As ImageProperty

                ''' <summary>
                ''' Pickup Request Caption
                ''' </summary>
                <Ordinal(24)>
                <ID("{EDEA367A-1DDA-43A3-948C-F28B89091A56}")>
                <Caption("Pickup Request Caption")>
                <Access(AccessLevel.Customer)>
                Public Property PickupRequestCaption As StringProperty

                ''' <summary>
                ''' Pickup Request Warning - No CCOF or A/R
                ''' </summary>
                <Ordinal(25)>
                <ID("{53F7BA7A-A400-4DEE-A7E9-4A8918CCA83F}")>
                <Caption("Pickup Request Warning - No CCOF or A/R")>
                <Access(AccessLevel.Customer)>
                Public Property PickupRequestWarningForNoCCOFOrAr As StringProperty

                ''' <summary>
                ''' Pickup Request Warning - No Delivery Address
                ''' </summary>
                <Ordinal(26)>
                <ID("{E763C60C-29A0-4987-BDF4-53E59F5DD3CC}")>
                <Caption("Pickup Request Warning - No Delivery Address")>
                <Access(AccessLevel.Customer)>
                Public Property PickupRequestWarningForNoDeliveryAddress As StringProperty

                ''' <summary>
                ''' Locker Drop Off Enabled
                ''' </summary>
                <Ordinal(27)>
                <ID("{48BCBF7C-791A-43B5-ABB6-C1C2899E4DF7}")>
                <Caption("Locker Drop Off Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property LockerDropOffEnabled As BooleanProperty

                ''' <summary>
                ''' Locker Drop Off Icon
                ''' </summary>
                <Ordinal(28)>
                <ID("{954F61FC-8426-4FDF-8EF8-2C7FC6E6DA0F}")>
                <Caption("Locker Drop Off Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property LockerDropOffIcon As ImageProperty

                ''' <summary>
                ''' Locker Drop Off Caption
                ''' </summary>
                <Ordinal(29)>
                <ID("{210F6DFF-9033-48B6-AFD3-61AF344266B8}")>
                <Caption("Locker Drop Off Caption")>
                <Access(AccessLevel.Customer)>
                Public Property LockerDropOffCaption As StringProperty

                ''' <summary>
                ''' Locker Drop Off Warning - No CCOF or A/R
                ''' </summary>
                <Ordinal(30)>
                <ID("{210F6DFF-9033-48B6-AFD3-61AF344266B9}")>
                <Caption("Locker Drop Off Warning - No CCOF or A/R")>
                <Access(AccessLevel.Customer)>
                Public Property LockerDropOffWarningForNoCCOFOrAr As StringProperty

                ''' <summary>
                ''' My Orders Enabled
                ''' </summary>
                <Ordinal(31)>
                <ID("{A158C8E8-37BD-42D3-A860-6D61E70338AF}")>
                <Caption("My Orders Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property MyOrdersEnabled As BooleanProperty

                ''' <summary>
                ''' My Orders Icon
                ''' </summary>
                <Ordinal(32)>
                <ID("{87182F84-32EE-4BAE-8345-757C2D4A949D}")>
                <Caption("My Orders Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property MyOrdersIcon As ImageProperty

                ''' <summary>
                ''' My Orders Caption
                ''' </summary>
                <Ordinal(33)>
                <ID("{2A6C3AC2-FA63-49C8-AD59-15878F80DF3A}")>
                <Caption("My Orders Caption")>
                <Access(AccessLevel.Customer)>
                Public Property MyOrdersCaption As StringProperty

                ''' <summary>
                ''' Coupons Enabled
                ''' </summary>
                <Ordinal(34)>
                <ID("{14AD06E1-8A3C-4F78-9A2C-FC6C699F291E}")>
                <Caption("Coupons Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property CouponsEnabled As BooleanProperty

                ''' <summary>
                ''' Coupons Icon
                ''' </summary>
                <Ordinal(35)>
                <ID("{07BF362D-B58B-4EFD-8E05-D22868490BCB}")>
                <Caption("Coupons Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property CouponsIcon As ImageProperty

                ''' <summary>
                ''' Coupons Caption
                ''' </summary>
                <Ordinal(36)>
                <ID("{E51FE264-E72C-4739-8542-39C8A0B682EE}")>
                <Caption("Coupons Caption")>
                <Access(AccessLevel.Customer)>
                Public Property CouponsCaption As StringProperty

                ''' <summary>
                ''' Kiosk Enabled
                ''' </summary>
                <Ordinal(37)>
                <ID("{6BC32A1A-DAF5-4146-8AC9-556E6A1EFB86}")>
                <Caption("Kiosk Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property KioskEnabled As BooleanProperty

                ''' <summary>
                ''' Kiosk Icon
                ''' </summary>
                <Ordinal(38)>
                <ID("{1DDB809F-D250-4561-B939-0462CD5B20BB}")>
                <Caption("Kiosk Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property KioskIcon As ImageProperty

                ''' <summary>
                ''' Kiosk Caption
                ''' </summary>
                <Ordinal(39)>
                <ID("{0116EBDD-8E91-47FC-9E49-BF1A96C08B4B}")>
                <Caption("Kiosk Caption")>
                <Access(AccessLevel.Customer)>
                Public Property KioskCaption As StringProperty

                ''' <summary>
                ''' Gift Cards Enabled
                ''' </summary>
                <Ordinal(40)>
                <ID("{9A0E505D-E22B-45DF-BFBC-22E44D763431}")>
                <Caption("Gift Cards Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property GiftCardsEnabled As BooleanProperty

                ''' <summary>
                ''' Gift Cards Icon
                ''' </summary>
                <Ordinal(41)>
                <ID("{110A49E5-8425-4DA3-96BD-5536A6BE99D4}")>
                <Caption("Gift Cards Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property GiftCardsIcon As ImageProperty

                ''' <summary>
                ''' Gift Cards Caption
                ''' </summary>
                <Ordinal(42)>
                <ID("{1A44C3F2-E3F8-4B5C-B930-1282B02AF759}")>
                <Caption("Gift Cards Caption")>
                <Access(AccessLevel.Customer)>
                Public Property GiftCardsCaption As StringProperty

                ''' <summary>
                ''' Refer A Friend Enabled
                ''' </summary>
                <Ordinal(43)>
                <ID("{D8D88B3F-E660-4646-967B-64AA5D587881}")>
                <Caption("Refer A Friend Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property ReferAFriendEnabled As BooleanProperty

                ''' <summary>
                ''' Refer A Friend Icon
                ''' </summary>
                <Ordinal(44)>
                <ID("{64CE6E6A-62A4-4A9D-955A-30C1230EDCB7}")>
                <Caption("Refer A Friend Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property ReferAFriendIcon As ImageProperty

                ''' <summary>
                ''' Refer A Friend Caption
                ''' </summary>
                <Ordinal(45)>
                <ID("{107E75DA-889D-43BC-A48B-4B708D10969E}")>
                <Caption("Refer A Friend Caption")>
                <Access(AccessLevel.Customer)>
                Public Property ReferAFriendCaption As StringProperty

                ''' <summary>
                ''' Pricing Enabled
                ''' </summary>
                <Ordinal(46)>
                <ID("{F26239DD-4213-4B32-B3AB-D42260BE93B9}")>
                <Caption("Pricing Enabled")>
                <Access(AccessLevel.Customer)>
                Public Property PricingEnabled As BooleanProperty

                ''' <summary>
                ''' Pricing Icon
                ''' </summary>
                <Ordinal(47)>
                <ID("{BF1B139C-5451-44AD-89A2-C8D495AE016D}")>
                <Caption("Pricing Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property PricingIcon As ImageProperty

                ''' <summary>
                ''' Pricing Caption
                ''' </summary>
                <Ordinal(48)>
                <ID("{7A77EF33-A96F-4FBB-8FB1-8916D13FA6BF}")>
                <Caption("Pricing Caption")>
                <Access(AccessLevel.Customer)>
                Public Property PricingCaption As StringProperty

                ''' <summary>
                ''' Help Icon
                ''' </summary>
                <Ordinal(49)>
                <ID("{5AD1351F-CF29-461A-A8DB-103D3D0596FE}")>
                <Caption("Help Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property HelpIcon As ImageProperty

                ''' <summary>
                ''' Help Caption
                ''' </summary>
                <Ordinal(50)>
                <ID("{460C25D9-8D92-464B-B148-4CA2EF4FFA31}")>
                <Caption("Help Caption")>
                <Access(AccessLevel.Customer)>
                Public Property HelpCaption As StringProperty

                ''' <summary>
                ''' Log Out Icon
                ''' </summary>
                <Ordinal(51)>
                <ID("{1524A5A0-FD49-4CD6-84B5-8466F34A1F16}")>
                <Caption("Log Out Icon")>
                <Tag("DPI")>
                <Access(AccessLevel.Customer)>
                Public Property LogOutIcon As ImageProperty

                ''' <summary>
                ''' Log Out Caption
                ''' </summary>
                <Ordinal(52)>
                <ID("{501F803F-D8A5-4A48-BE06-5713D9A9BA06}")>
                <Caption("Log Out Caption")>
                <Access(AccessLevel.Customer)>
                Public Property LogOutCaption As StringProperty

                ''' <summary>
                '''    CCOF Expired Warning
                ''' </summary>
                <Ordinal(53)>
                <ID("{AB5F945C-D284-4920-B52E-D223BBE0B115}")>
                <Caption("CCOF Expired Warning")>
                <Access(AccessLevel.Customer)>
                Public Property CCOFExpiredWarning As StringProperty

            End Class
        End Class
    End Class
End Namespace
