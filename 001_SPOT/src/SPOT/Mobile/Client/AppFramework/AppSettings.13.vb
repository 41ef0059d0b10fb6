' Declares settings nodes for the mobile client's views, nested as AppSettings, then
' ViewSettingsNode, then a general node (holding a validation error node and a state list node), a
' gift cards node and a help node. Every node inherits MetaStoreContainer. Each setting is a
' private field behind a public property that only stores and returns the value, and each property
' carries Ordinal, ID, Caption and access metadata. The state list, gift card and help nodes set
' defaults in their constructors, which run before any outside assignment, so a later setter call
' replaces a default rather than being overwritten by it.
Option Strict On
Option Explicit On
Option Infer Off

Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
   Partial Public Class AppSettings
      Inherits SPOT.AppFramework.MetaStoreContainer

      Partial Public Class ViewSettingsNode
         Inherits SPOT.AppFramework.MetaStoreContainer

         Partial Public Class ViewSettingsGeneralNode
            Inherits SPOT.AppFramework.MetaStoreContainer

            Partial Public Class ViewSettingsGeneralValidationErrorNode
               Inherits SPOT.AppFramework.MetaStoreContainer

               ''' <summary>
               ''' Backing field for the property below. The property adds no logic, so reading it
               ''' gives exactly what was last assigned.
               ''' </summary>
               Private _StateRequiredError As SPOT.AppFramework.StringProperty
               ''' <summary>
               ''' The Caption text "State Required Error" is a display label that is separate from
               ''' the property name. Ordinal 35 places this first among the error properties
               ''' declared here.
               ''' </summary>
               <Ordinal(35), ID("{155651AB-4A75-43E0-A59D-937B8D3CC48F}"), Caption("State Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property StateRequiredError() As StringProperty
                  Get
                     Return Me._StateRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     ' The setter performs no null or format check, so assigning Nothing replaces
                     ' the message without error.
                     Me._StateRequiredError = value
                  End Set
               End Property

               ''' <summary>
               ''' Paired with StateRequiredError: one text is for a missing state and this one is
               ''' for a state that is present but invalid, as the captions distinguish.
               ''' </summary>
               Private _StateInvalidError As SPOT.AppFramework.StringProperty
               <Ordinal(36), ID("{4D7BD554-475C-4C65-BFD2-57C05423C26A}"), Caption("State Invalid Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property StateInvalidError() As StringProperty
                  Get
                     Return Me._StateInvalidError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._StateInvalidError = value
                  End Set
               End Property

               ''' <summary>
               ''' Text for a missing zip value. No invalid-zip counterpart is declared alongside
               ''' it, unlike state, gift card number and confirmation code.
               ''' </summary>
               Private _ZipRequiredError As SPOT.AppFramework.StringProperty
               <Ordinal(37), ID("{38A9E5D5-E7E4-400C-9F3F-BBA9FFE15FBE}"), Caption("Zip Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property ZipRequiredError() As StringProperty
                  Get
                     Return Me._ZipRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._ZipRequiredError = value
                  End Set
               End Property

               ''' <summary>
               ''' Ordinal 38; the pattern of field, attributed property and plain get/set is the
               ''' same as for every error text in this class.
               ''' </summary>
               Private _GuidRequiredError As SPOT.AppFramework.StringProperty
               <Ordinal(38), ID("{138EF173-8224-41F9-9CF0-6BFC2BE42DE7}"), Caption("Guid Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property GuidRequiredError() As StringProperty
                  Get
                     Return Me._GuidRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._GuidRequiredError = value
                  End Set
               End Property

               ''' <summary>
               ''' The gift card number has three separate messages: required (ordinal 39), invalid
               ''' (40) and length (41). A caller can therefore report each failure with its own
               ''' text.
               ''' </summary>
               Private _GiftCardNumberRequiredError As SPOT.AppFramework.StringProperty
               <Ordinal(39), ID("{88A2C9D2-E9D5-41FA-A002-22DC9351BCF7}"), Caption("Gift Card Number Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property GiftCardNumberRequiredError() As StringProperty
                  Get
                     Return Me._GiftCardNumberRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._GiftCardNumberRequiredError = value
                  End Set
               End Property

               Private _GiftCardNumberInvalidError As SPOT.AppFramework.StringProperty
               <Ordinal(40), ID("{882AF84B-C1FA-4F90-A692-48864C91F718}"), Caption("Gift Card Number Invalid Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property GiftCardNumberInvalidError() As StringProperty
                  Get
                     Return Me._GiftCardNumberInvalidError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._GiftCardNumberInvalidError = value
                  End Set
               End Property

               ''' <summary>
               ''' Length error text, kept separate from the invalid-number text at ordinal 40.
               ''' </summary>
               Private _GiftCardNumberLengthError As SPOT.AppFramework.StringProperty
               <Ordinal(41), ID("{C1A2F23C-BBF8-41C5-B661-FE368286C101}"), Caption("Gift Card Number Length Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property GiftCardNumberLengthError() As StringProperty
                  Get
                     Return Me._GiftCardNumberLengthError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._GiftCardNumberLengthError = value
                  End Set
               End Property

               ''' <summary>
               ''' Confirmation code messages come as a required/invalid pair at ordinals 42 and 43,
               ''' matching the state pair at 35 and 36.
               ''' </summary>
               Private _ConfirmationCodeRequiredError As SPOT.AppFramework.StringProperty
               <Ordinal(42), ID("{A5F8E96C-BFAF-4C5E-9759-A62279E23BD7}"), Caption("Confirmation Code Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property ConfirmationCodeRequiredError() As StringProperty
                  Get
                     Return Me._ConfirmationCodeRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._ConfirmationCodeRequiredError = value
                  End Set
               End Property

               Private _ConfirmationCodeInvalidError As SPOT.AppFramework.StringProperty
               <Ordinal(43), ID("{E040DB1F-1224-471F-A006-23367F6A3C7C}"), Caption("Confirmation Code Invalid Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property ConfirmationCodeInvalidError() As StringProperty
                  Get
                     Return Me._ConfirmationCodeInvalidError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._ConfirmationCodeInvalidError = value
                  End Set
               End Property

               ''' <summary>
               ''' Text for a missing home store, ordinal 44.
               ''' </summary>
               Private _HomeStoreRequiredError As SPOT.AppFramework.StringProperty
               <Ordinal(44), ID("{05FD3813-18C0-4813-A8DF-7E157EC65860}"), Caption("Home Store Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property HomeStoreRequiredError() As StringProperty
                  Get
                     Return Me._HomeStoreRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._HomeStoreRequiredError = value
                  End Set
               End Property

               ''' <summary>
               ''' Text for a missing date range, ordinal 45. This property stores only the message;
               ''' it holds no range values.
               ''' </summary>
               Private _DateRangeRequiredError As SPOT.AppFramework.StringProperty
               <Ordinal(45), ID("{121419A0-F187-4509-9181-94385052763D}"), Caption("Date Range Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property DateRangeRequiredError() As StringProperty
                  Get
                     Return Me._DateRangeRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._DateRangeRequiredError = value
                  End Set
               End Property

               ''' <summary>
               ''' Last error text at ordinal 46; any new entry added here would continue the
               ''' sequence after it.
               ''' </summary>
               Private _PromoCodeRequiredError As SPOT.AppFramework.StringProperty
               <Ordinal(46), ID("{212D65F9-0D5F-44B6-AE79-E2E0DA9EEAC0}"), Caption("Promo Code Required Error"), AccessAttribute(AccessLevel.Public)> _
               Public Property PromoCodeRequiredError() As StringProperty
                  Get
                     Return Me._PromoCodeRequiredError
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._PromoCodeRequiredError = value
                  End Set
               End Property

            End Class

            ''' <summary>
            ''' Holds the two captions used for on and off states. The Ordinal numbering in this
            ''' class restarts at 1.
            ''' </summary>
            Public Class ViewSettingsGeneralStateListNode
               Inherits SPOT.AppFramework.MetaStoreContainer

               ''' <summary>
               ''' Seeds both captions so they hold values from construction onward instead of
               ''' reading as Nothing.
               ''' </summary>
               Public Sub New()

                  ' The visible text "Off" is the first constructor argument. The same Nothing and
                  ' False trailing arguments appear on every StringProperty built in this file.
                  Me.StateOffCaption = New StringProperty("Off", Nothing, False)

                  Me.StateOnCaption = New StringProperty("On", Nothing, False)

               End Sub

               ''' <summary>
               ''' Backing field written by the constructor through the property setter, not
               ''' directly.
               ''' </summary>
               Private _StateOffCaption As SPOT.AppFramework.StringProperty
               <Ordinal(1), ID("{3D938A87-5B16-46FF-8C2D-E71507067ABB}"), Caption("State Off"), AccessAttribute(AccessLevel.Public)> _
               Public Property StateOffCaption() As StringProperty
                  Get
                     Return Me._StateOffCaption
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._StateOffCaption = value
                  End Set
               End Property

               ''' <summary>
               ''' Ordinal 2 follows StateOffCaption at 1, so off is listed before on.
               ''' </summary>
               Private _StateOnCaption As SPOT.AppFramework.StringProperty
               <Ordinal(2), ID("{0C968D5F-181D-4806-9666-F6CE064C22E9}"), Caption("State On"), AccessAttribute(AccessLevel.Public)> _
               Public Property StateOnCaption() As StringProperty
                  Get
                     Return Me._StateOnCaption
                  End Get
                  Set(ByVal value As StringProperty)
                     Me._StateOnCaption = value
                  End Set
               End Property

            End Class

         End Class

         ''' <summary>
         ''' Texts for the gift cards screen: title, link button, zero-balance switch, per-card
         ''' field labels and the link popup. It is a sibling of the general node under
         ''' ViewSettingsNode.
         ''' </summary>
         Public Class ViewSettingsGiftCardsNode
            Inherits SPOT.AppFramework.MetaStoreContainer

            ''' <summary>
            ''' Assigns a default to all nine properties declared in this class, in the same order
            ''' as their ordinals 1 to 9.
            ''' </summary>
            Public Sub New()

               Me.ViewTitle = New StringProperty("Gift Cards", Nothing, False)

               ' The default text is stored in upper case exactly as written; nothing in this
               ' class changes its case.
               Me.LinkGiftCardButtonCaption = New StringProperty("LINK PURCHASED GIFT CARD", Nothing, False)

               ' Only the label for the switch lives here. The switch state itself is not a
               ' property of this node.
               Me.HideZeroBalanceSwitchCaption = New StringProperty("Hide Zero Balance", Nothing, False)

               ' The three card labels end with a colon, which suggests a value is shown after
               ' each label.
               Me.CardNumberCaption = New StringProperty("Card Number:", Nothing, False)

               Me.CardBalanceCaption = New StringProperty("Balance:", Nothing, False)

               Me.CardActivatedCaption = New StringProperty("Activated:", Nothing, False)

               ' The popup title, field caption and input hint (ordinals 7 to 9) are the texts
               ' used for linking a gift card.
               Me.LinkGiftCardPopupTitle = New StringProperty("Link Gift Card", Nothing, False)

               Me.LinkGiftCardCaption = New StringProperty("Gift Card Number", Nothing, False)

               Me.LinkGiftCardInputFieldHint = New StringProperty("Please Enter Gift Card Number", Nothing, False)

            End Sub

            ''' <summary>
            ''' Ordinal 1 here duplicates the help node's ViewTitle ordinal. Ordinals are scoped to
            ''' their own class, and the two classes use different ID strings.
            ''' </summary>
            Private _ViewTitle As SPOT.AppFramework.StringProperty
            <Ordinal(1), ID("{5EAF314B-5207-45F9-A16D-BC1D7334D462}"), Caption("View Title"), AccessAttribute(AccessLevel.Public)> _
            Public Property ViewTitle() As StringProperty
               Get
                  Return Me._ViewTitle
               End Get
               Set(ByVal value As StringProperty)
                  Me._ViewTitle = value
               End Set
            End Property

            Private _LinkGiftCardButtonCaption As SPOT.AppFramework.StringProperty
            <Ordinal(2), ID("{5DF99DA3-21A7-4BF6-A75E-35E1D84478C9}"), Caption("Link Gift Card Button Caption"), AccessAttribute(AccessLevel.Public)> _
            Public Property LinkGiftCardButtonCaption() As StringProperty
               Get
                  Return Me._LinkGiftCardButtonCaption
               End Get
               Set(ByVal value As StringProperty)
                  Me._LinkGiftCardButtonCaption = value
               End Set
            End Property

            ''' <summary>
            ''' The Caption attribute repeats the word "Switch" while the default text is "Hide Zero
            ''' Balance". The attribute and the default value are independent of each other.
            ''' </summary>
            Private _HideZeroBalanceSwitchCaption As SPOT.AppFramework.StringProperty
            <Ordinal(3), ID("{3372D4EC-34D6-45C8-B26A-0A72BE8B907A}"), Caption("Hide Zero Balance Switch Caption"), AccessAttribute(AccessLevel.Public)> _
            Public Property HideZeroBalanceSwitchCaption() As StringProperty
               Get
                  Return Me._HideZeroBalanceSwitchCaption
               End Get
               Set(ByVal value As StringProperty)
                  Me._HideZeroBalanceSwitchCaption = value
               End Set
            End Property

            Private _CardNumberCaption As SPOT.AppFramework.StringProperty
            <Ordinal(4), ID("{60914610-B72D-4158-A4A8-8F5F3F4DD184}"), Caption("Card Number Caption"), AccessAttribute(AccessLevel.Public)> _
            Public Property CardNumberCaption() As StringProperty
               Get
                  Return Me._CardNumberCaption
               End Get
               Set(ByVal value As StringProperty)
                  Me._CardNumberCaption = value
               End Set
            End Property

            Private _CardBalanceCaption As SPOT.AppFramework.StringProperty
            <Ordinal(5), ID("{5AE2470A-2592-4DEB-9CED-3F0F6871AE85}"), Caption("Card Balance Caption"), AccessAttribute(AccessLevel.Public)> _
            Public Property CardBalanceCaption() As StringProperty
               Get
                  Return Me._CardBalanceCaption
               End Get
               Set(ByVal value As StringProperty)
                  Me._CardBalanceCaption = value
               End Set
            End Property

            Private _CardActivatedCaption As SPOT.AppFramework.StringProperty
            <Ordinal(6), ID("{9C65F9ED-B5D8-45E2-AAD2-9F55A630DE44}"), Caption("Card Activated Caption"), AccessAttribute(AccessLevel.Public)> _
            Public Property CardActivatedCaption() As StringProperty
               Get
                  Return Me._CardActivatedCaption
               End Get
               Set(ByVal value As StringProperty)
                  Me._CardActivatedCaption = value
               End Set
            End Property

            ''' <summary>
            ''' Title of the link popup, distinct from LinkGiftCardCaption at ordinal 8, which
            ''' labels the number field.
            ''' </summary>
            Private _LinkGiftCardPopupTitle As SPOT.AppFramework.StringProperty
            <Ordinal(7), ID("{1F2E8F08-B103-499B-AA14-1F5E755E8B6E}"), Caption("Link Gift Card Popup Title"), AccessAttribute(AccessLevel.Public)> _
            Public Property LinkGiftCardPopupTitle() As StringProperty
               Get
                  Return Me._LinkGiftCardPopupTitle
               End Get
               Set(ByVal value As StringProperty)
                  Me._LinkGiftCardPopupTitle = value
               End Set
            End Property

            Private _LinkGiftCardCaption As SPOT.AppFramework.StringProperty
            <Ordinal(8), ID("{2EDAA160-C809-45E8-9DEE-B8DD9B968D76}"), Caption("Link Gift Card Caption"), AccessAttribute(AccessLevel.Public)> _
            Public Property LinkGiftCardCaption() As StringProperty
               Get
                  Return Me._LinkGiftCardCaption
               End Get
               Set(ByVal value As StringProperty)
                  Me._LinkGiftCardCaption = value
               End Set
            End Property

            ''' <summary>
            ''' Hint text for the number input field, ordinal 9, the last property in this class.
            ''' </summary>
            Private _LinkGiftCardInputFieldHint As SPOT.AppFramework.StringProperty
            <Ordinal(9), ID("{E60ED60D-FA23-4E9E-BAE0-13C4BEF448D9}"), Caption("Link Gift Card Input Field Hint"), AccessAttribute(AccessLevel.Public)> _
            Public Property LinkGiftCardInputFieldHint() As StringProperty
               Get
                  Return Me._LinkGiftCardInputFieldHint
               End Get
               Set(ByVal value As StringProperty)
                  Me._LinkGiftCardInputFieldHint = value
               End Set
            End Property

         End Class

         Partial Public Class ViewSettingsHelpNode
            Inherits SPOT.AppFramework.MetaStoreContainer

            ''' <summary>
            ''' Seeds the help screen settings: the title, enable flags, captions, icons, URLs and
            ''' the about-section captions. It assigns more properties than this class declares, and
            ''' the assignments run in the order written.
            ''' </summary>
            Public Sub New()

               Me.ViewTitle = New StringProperty("Help", Nothing, False)

               ' Every enable flag in this constructor is built with the same arguments: True, an
               ' empty string and False.
               Me.StoreInformationEnable = New BooleanProperty(True, "", False)

               Me.StoreInformationCaption = New StringProperty("Store Information", Nothing, False)

               ' Image paths are relative and use backslash separators, with a folder prefix of
               ' "Help" or "Menu". Both numeric arguments are 0 for every image built here.
               Me.StoreInformationIcon = New ImageProperty("Help\DrivingDirections", 0, 0)

               Me.StorePhoneEnable = New BooleanProperty(True, "", False)

               Me.StorePhoneIcon = New ImageProperty("Help\Help_Phone", 0, 0)

               Me.StoreEmailEnable = New BooleanProperty(True, "", False)

               Me.StoreEmailIcon = New ImageProperty("Help\Help_Email", 0, 0)

               Me.FAQsEnable = New BooleanProperty(True, "", False)

               Me.FAQsCaption = New StringProperty("FAQs", Nothing, False)

               ' The FAQs and About icons come from the "Menu" folder rather than the "Help"
               ' folder. The About icon reuses the "Menu\Orders" path.
               Me.FAQsIcon = New ImageProperty("Menu\Help", 0, 0)

               ' The FAQs and website URLs both start as the same literal as their first argument,
               ' unlike the captions, which have visible text.
               Me.FAQsURL = New StringProperty("", Nothing, False)

               Me.WebsiteEnable = New BooleanProperty(True, "", False)

               Me.WebsiteCaption = New StringProperty("Website", Nothing, False)

               Me.WebsiteIcon = New ImageProperty("Help\Website", 0, 0)

               Me.WebsiteURL = New StringProperty("", Nothing, False)

               Me.FeedbackEnable = New BooleanProperty(True, "", False)

               Me.FeedbackCaption = New StringProperty("Feedback", Nothing, False)

               Me.FeedbackIcon = New ImageProperty("Help\Feedback", 0, 0)

               Me.AboutCaption = New StringProperty("About the App", Nothing, False)

               Me.AboutIcon = New ImageProperty("Menu\Orders", 0, 0)

               ' The braces are part of the stored literal. This constructor substitutes nothing
               ' into it.
               Me.AboutProductNameCaption = New StringProperty("{{COMPANYNAME}}", Nothing, False)

               Me.AboutReleasedDateCaption = New StringProperty("Released", Nothing, False)

               Me.AboutCustomerKeyCaption = New StringProperty("Customer Key", Nothing, False)

            End Sub

            ''' <summary>
            ''' Ordinal 1 for the help view title, using a different ID string from the gift cards
            ''' ViewTitle.
            ''' </summary>
            Private _ViewTitle As SPOT.AppFramework.StringProperty
            <Ordinal(1), ID("{28893342-BA4A-4B49-A623-8B7802B8E309}"), Caption("View Title"), AccessAttribute(AccessLevel.Public)> _
            Public Property ViewTitle() As StringProperty
               Get
                  Return Me._ViewTitle
               End Get
               Set(ByVal value As StringProperty)
                  Me._ViewTitle = value
               End Set
            End Property

            ''' <summary>
            ''' The flag for store information is a BooleanProperty rather than a StringProperty.
            ''' Its Caption reads "Enabled" while the property name ends in "Enable".
            ''' </summary>
            Private _StoreInformationEnable As SPOT.AppFramework.BooleanProperty
            <Ordinal(2), ID("{8AEC6E80-07DC-4A9A-AA25-7DF2F7BEBDB3}"), Caption("Store Information Enabled"), AccessAttribute(AccessLevel.Public)> _
            Public Property StoreInformationEnable() As BooleanProperty
               Get
                  Return Me._StoreInformationEnable
               End Get
               Set(ByVal value As BooleanProperty)
                  Me._StoreInformationEnable = value
               End Set
            End Property

            ''' <summary>
            ''' Caption for the store information entry, ordinal 3, placed between its enable flag
            ''' and its icon.
            ''' </summary>
            Private _StoreInformationCaption As SPOT.AppFramework.StringProperty
            <Ordinal(3), ID("{0F358B04-2DA9-41D0-AD59-ABDDC9410192}"), Caption("Store Information Caption"), AccessAttribute(AccessLevel.Public)> _
            Public Property StoreInformationCaption() As StringProperty
               Get
                  Return Me._StoreInformationCaption
               End Get
               Set(ByVal value As StringProperty)
                  Me._StoreInformationCaption = value
               End Set
            End Property

            ''' <summary>
            ''' ImageProperty backing field. Its default path is set in the constructor.
            ''' </summary>
            Private _StoreInformationIcon As SPOT.AppFramework.ImageProperty
            ''' <summary>
            ''' The Tag("DPI") attribute appears only on the ImageProperty members in this file. The
            ''' string and boolean properties do not carry it.
            ''' </summary>
            <Ordinal(4), ID("{6DEAF9DF-2410-402B-9986-8F900B2ACEA5}"), Caption("Store Information Icon"), Tag("DPI"), AccessAttribute(AccessLevel.Public)> _
            Public Property StoreInformationIcon() As ImageProperty
               Get
                  Return Me._StoreInformationIcon
               End Get
               Set(ByVal value As ImageProperty)
                  Me._StoreInformationIcon = value
               End Set
            End Property

            ''' <summary>
            ''' The phone entry has an enable flag (5) and an icon (6) but no caption property
            ''' declared in this class.
            ''' </summary>
            Private _StorePhoneEnable As SPOT.AppFramework.BooleanProperty
            <Ordinal(5), ID("{A2303E5C-8238-4B5E-B752-A0B556ADE962}"), Caption("Store Phone Enabled"), AccessAttribute(AccessLevel.Public)> _
            Public Property StorePhoneEnable() As BooleanProperty
               Get
                  Return Me._StorePhoneEnable
               End Get
               Set(ByVal value As BooleanProperty)
                  Me._StorePhoneEnable = value
               End Set
            End Property

            ''' <summary>
            ''' The phone icon's default path is "Help\Help_Phone", set in the constructor.
            ''' </summary>
            Private _StorePhoneIcon As SPOT.AppFramework.ImageProperty
            <Ordinal(6), ID("{1C18FE43-26ED-44DA-AF23-E838E69B6C57}"), Caption("Store Phone Icon"), Tag("DPI"), AccessAttribute(AccessLevel.Public)> _
            Public Property StorePhoneIcon() As ImageProperty
               Get
                  Return Me._StorePhoneIcon
               End Get
               Set(ByVal value As ImageProperty)
                  Me._StorePhoneIcon = value
               End Set
            End Property

            ''' <summary>
            ''' Enable flag for the store email entry, ordinal 7, the last property declared in this
            ''' class. Its icon is assigned in the constructor.
            ''' </summary>
            Private _StoreEmailEnable As SPOT.AppFramework.BooleanProperty
            <Ordinal(7), ID("{1C1C8501-ECCF-49B6-A463-E3F6CC47D29E}"), Caption("Store Email Enabled"), AccessAttribute(AccessLevel.Public)> _
            Public Property StoreEmailEnable() As BooleanProperty
               Get
                  Return Me._StoreEmailEnable
               End Get
               Set(ByVal value As BooleanProperty)
                  Me._StoreEmailEnable = value
               End Set
            End Property

         End Class

      End Class

   End Class

End Namespace
