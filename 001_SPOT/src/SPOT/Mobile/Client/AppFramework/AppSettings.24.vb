' Declares configurable text and visibility settings for mobile client views as attributed
' properties nested inside AppSettings. The ViewSettingsNode container holds two child nodes with
' settings: ViewSettingsProfileNode adds boolean flags, and ViewSettingsReferralNode holds the
' captions and flags for the referral screen. Every setting carries the same four attributes: an
' Ordinal, a GUID ID, a display Caption and Access(AccessLevel.Hidden). Referral settings are
' created with default values where they are declared. The profile flags in this part have no
' initializer, so they start as Nothing.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits SPOT.AppFramework.MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsProfileNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' The Profile node's ordinals in this part run from 91 to 95. A new setting should
            ''' take an unused ordinal and a freshly generated GUID. Reusing another entry's ID
            ''' would give two settings the same identity.
            ''' </summary>
            <Ordinal(91), ID("{EC120F84-C3D4-4706-AE4E-D424D542E1B3}"), Caption("Hide Birthday Field"), Access(AccessLevel.Hidden)>
            Public Property HideBirthdayField() As BooleanProperty

            <Ordinal(92), ID("{2904C1CC-3FB0-4E94-8FA7-F05AA1D5B0B4}"), Caption("Hide LockerPin Field"), Access(AccessLevel.Hidden)>
            Public Property HideLockerPinField() As BooleanProperty

            ''' <summary>
            ''' This flag and the next name their type with the full SPOT.AppFramework prefix. It is
            ''' the same BooleanProperty type that the Imports resolves for the neighbouring flags.
            ''' </summary>
            <Ordinal(93), ID("{D8C94676-713D-4397-9135-EEB046298A0E}"), Caption("Hide Delivery Address Button"), Access(AccessLevel.Hidden)>
            Public Property HideDeliveryAddressButton() As SPOT.AppFramework.BooleanProperty

            <Ordinal(94), ID("{31E0DC25-7CFB-4060-94A5-903617B18028}"), Caption("Hide Billing Address Button"), Access(AccessLevel.Hidden)>
            Public Property HideBillingAddressButton() As SPOT.AppFramework.BooleanProperty

            <Ordinal(95), ID("{F85DC9C8-9581-4736-9474-FC40AC8070A7}"), Caption("Allow Changing Home Store"), Access(AccessLevel.Hidden)>
            Public Property AllowChangingHomeStore() As BooleanProperty

        End Class

        ''' <summary>
        ''' Ordinals in this node start again at 1, so each node numbers its settings on its own.
        ''' </summary>
        Public Class ViewSettingsReferralNode
            Inherits MetaStoreContainer

            <Ordinal(1), ID("{1AF03877-AB87-4A6B-B25F-A841CC5DB0A4}"), Caption("View Title"), Access(AccessLevel.Hidden)>
            Public Property ViewTitle() As StringProperty = New StringProperty("Refer a Friend", Nothing, False)

            <Ordinal(2), ID("{C79AAE96-5B89-4650-A0F0-6B94260B3B7A}"), Caption("Invite Friends Button Caption"), Access(AccessLevel.Hidden)>
            Public Property InviteFriendsButtonCaption() As StringProperty = New StringProperty("INVITE FRIENDS", Nothing, False)

            ''' <summary>
            ''' The default text contains a {{COMPANYNAME}} marker. Changing the text should keep
            ''' the marker exactly as written wherever the company name should appear.
            ''' </summary>
            <Ordinal(3), ID("{6584148D-D9C6-49A2-8EB4-A0E9502676F7}"), Caption("Offer Caption"), Access(AccessLevel.Hidden)>
            Public Property OfferCaption() As StringProperty = New StringProperty("Share {{COMPANYNAME}} with your friends and you both receive $10.00.", Nothing, False)

            <Ordinal(4), ID("{4960A875-A87A-4C6F-8034-9B558EB4C951}"), Caption("Offer Details Caption"), Access(AccessLevel.Hidden)>
            Public Property OfferDetailsCaption() As StringProperty = New StringProperty("Simply share your personal referral code and receive credit when your friend uses us for the first time.", Nothing, False)

            <Ordinal(5), ID("{94647ED9-3079-409C-A2D7-9FBFEC486685}"), Caption("Code Caption"), Access(AccessLevel.Hidden)>
            Public Property CodeCaption() As StringProperty = New StringProperty("YOUR CODE", Nothing, False)

            ''' <summary>
            ''' The credit section starts hidden (True), while the balance flag below starts as
            ''' False. With the defaults, the reward balance is shown and the credit is not.
            ''' </summary>
            <Ordinal(6), ID("{3CDA5DA6-1411-4F63-85A4-BC1EADCF500D}"), Caption("Credit Hidden"), Access(AccessLevel.Hidden)>
            Public Property CreditHidden() As BooleanProperty = New BooleanProperty(True, "", False)

            <Ordinal(7), ID("{DF592090-C27C-487B-96B3-29A173E1521B}"), Caption("Credit Caption"), Access(AccessLevel.Hidden)>
            Public Property CreditCaption() As StringProperty = New StringProperty("YOUR CREDIT", Nothing, False)

            <Ordinal(8), ID("{E7032D5A-AA0C-4BC9-9DDD-69828FEB4D78}"), Caption("Balance Hidden"), Access(AccessLevel.Hidden)>
            Public Property BalanceHidden() As BooleanProperty = New BooleanProperty(False, "", False)

            ''' <summary>
            ''' The Caption attribute reads "Balance Caption", but the property is
            ''' RewardBalanceCaption. Code that looks this setting up by property name must use
            ''' RewardBalanceCaption.
            ''' </summary>
            <Ordinal(9), ID("{B91EF9BE-DDE1-430D-8598-687B8A877E3C}"), Caption("Balance Caption"), Access(AccessLevel.Hidden)>
            Public Property RewardBalanceCaption() As StringProperty = New StringProperty("REWARD BALANCE", Nothing, False)

            <Ordinal(10), ID("{216A5473-7251-4B2A-A37A-ABB65486A945}"), Caption("Load From Contacts Button Caption"), Access(AccessLevel.Hidden)>
            Public Property LoadFromContactsButtonCaption() As StringProperty = New StringProperty("LOAD FROM CONTACTS", Nothing, False)

            ''' <summary>
            ''' The {0} slot is left to be filled by the caller. Translated or edited defaults
            ''' should keep it.
            ''' </summary>
            <Ordinal(11), ID("{2ACD0759-7370-4CF1-AB25-89D7A04CDB82}"), Caption("Thank You Caption"), Access(AccessLevel.Hidden)>
            Public Property ThankYouCaption() As StringProperty = New StringProperty("{0} - THANK YOU!", Nothing, False)

            <Ordinal(12), ID("{2681DAE6-2496-4BD0-9A0B-01F30A4EE613}"), Caption("Thank You 2 Caption"), Access(AccessLevel.Hidden)>
            Public Property ThankYou2Caption() As StringProperty = New StringProperty("for Referring a Friend", Nothing, False)

            <Ordinal(13), ID("{1214F908-DEBC-4D98-B144-9F737D62F003}"), Caption("Notified Message Title"), Access(AccessLevel.Hidden)>
            Public Property NotifiedMessageTitle() As StringProperty = New StringProperty("{0} has been Notified!", Nothing, False)

            ''' <summary>
            ''' {0} appears twice in this default text. If the text goes through a composite-format
            ''' call, both slots receive the same single argument, so only one value is needed.
            ''' </summary>
            <Ordinal(14), ID("{B945C969-E687-498A-BC7D-B7E477DBA7A2}"), Caption("Notified Message Caption"), Access(AccessLevel.Hidden)>
            Public Property NotifiedMessageCaption() As StringProperty = New StringProperty("{0} has been sent a $10 coupon, and you will receive a $10 coupon when {0} uses us for the first time.", Nothing, False)

        End Class

        Partial Public Class ViewSettingsRoutePickupNode
            Inherits MetaStoreContainer

        End Class

    End Class

End Class
End Namespace
