' Declares a tree of configuration nodes for the mobile client, in which AppSettings holds a
' SystemSettingsNode that nests five containers. The containers cover push notification templates,
' local authentication prompts, franchise home-store selection, card tokenization and analytics.
' Every node derives from a MetaStoreContainer type and exposes its settings only as public
' properties, with no methods or logic of its own. Each setting is a typed property wrapper
' (boolean, string, integer or multi-line string) tagged with an ordinal, a GUID identifier, a
' caption and an access level. Most settings are constructed with a default value, while a few are
' declared bare with no starting value.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits SYTANOR.AppFramework.MetaStoreContainer

        Partial Public Class SystemSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class NotificationSettingsNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Template settings come in a standard and a silent variant for each of iOS and
                ''' Android. None of the four is constructed with a default here, unlike most
                ''' settings in the sibling nodes, so code reading them cannot rely on a starting
                ''' value.
                ''' </summary>
                <Ordinal(1)>
                <ID("E7991EE6-82CE-47CE-8D72-6701A2131A34")>
                <Caption("IOS Notification Template")>
                <Access(AccessLevel.Public)>
                Public Property StandardTemplate_iOS As StringProperty

                ''' <summary>
                ''' The Android template takes ordinal 2, directly after its iOS counterpart, so
                ''' each variant lists iOS before Android.
                ''' </summary>
                <Ordinal(2)>
                <ID("3245BF43-3650-4797-82EB-8C0A204EEB3E")>
                <Caption("Android Notification Template")>
                <Access(AccessLevel.Public)>
                Public Property StandardTemplate_Android As StringProperty


                ''' <summary>
                ''' The silent pair continues the ordinal sequence at 3 and 4, which keeps both
                ''' standard templates ahead of both silent ones.
                ''' </summary>
                <Ordinal(3)>
                <ID("B1C90115-8304-4425-A8BF-A5CFACD019D9")>
                <Caption("IOS Notification Template - Silent")>
                <Access(AccessLevel.Public)>
                Public Property SilentTemplate_iOS As StringProperty

                <Ordinal(4)>
                <ID("C74EC115-90AA-4E94-BA1E-CB69A8B094B9")>
                <Caption("Android Notification Template - Silent")>
                <Access(AccessLevel.Public)>
                Public Property SilentTemplate_Android As StringProperty

            End Class

            ''' <summary>
            ''' Groups one flag and three texts for a local authentication prompt. The flag starts
            ''' at False, and the strings give the reason shown when asking and the caption and
            ''' message of the alert raised when verification fails.
            ''' </summary>
            Public Class LocalAuthenticationSettingsNode
                Inherits MetaStoreContainer

                <Ordinal(1)>
                <ID("{FC7110A6-30F9-462B-A32A-5A14234E9767}")>
                <Caption("Authentication Required")>
                <Access(AccessLevel.Public)>
                Public Property AuthenticationRequired As New BooleanProperty(False)

                ''' <summary>
                ''' Each string in this node is constructed with English default wording, so it has
                ''' text before any value is assigned.
                ''' </summary>
                <Ordinal(2)>
                <ID("{308CEB3C-4775-4BCB-B6C9-F0BF2760AE39}")>
                <Caption("Authentication Reason Text")>
                <Access(AccessLevel.Public)>
                Public Property AuthenticationReasonText As New StringProperty("Please authenticate to proceed.")

                ''' <summary>
                ''' The failed-alert caption and message at ordinals 3 and 4 form a pair: a short
                ''' title and a longer explanation asking the user to retry.
                ''' </summary>
                <Ordinal(3)>
                <ID("{38892C43-7228-491B-82BF-6B24E28AE746}")>
                <Caption("Authentication Failed Alert Caption")>
                <Access(AccessLevel.Public)>
                Public Property AuthenticationFailedAlertCaption As New StringProperty("Authentication failed")

                <Ordinal(4)>
                <ID("{A4909DB7-6ADA-40B0-97E0-CE0FA6147BC5}")>
                <Caption("Authentication Failed Alert Message")>
                <Access(AccessLevel.Public)>
                Public Property AuthenticationFailedAlertMessage As New StringProperty("You could not be verified, please try again.")

            End Class

            ''' <summary>
            ''' Settings for the home-store selection flow, numbered 1 through 15: three boolean
            ''' switches, one integer radius and eleven strings. All three switches default to
            ''' False, and the container-app lexical key is the only setting here declared without a
            ''' default.
            ''' </summary>
            Public Class FranchiseSettingsNode
                Inherits MetaStoreContainer

                <Ordinal(1)>
                <ID("{B5B00DC1-D689-4E21-9F04-046D65A68552}")>
                <Caption("Franchise - Is Container App")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseIsContainerApp As New BooleanProperty(False)

                ''' <summary>
                ''' Unlike its neighbours, this key has no initial value, so it carries nothing
                ''' until assigned.
                ''' </summary>
                <Ordinal(2)>
                <ID("{EB2FE907-5692-46E5-A1C7-C43E76C7D2BA}")>
                <Caption("Franchise - Container App Lexical Key")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseContainerAppLexicalKey As StringProperty

                <Ordinal(3)>
                <ID("{05781B99-C01D-4AEE-BF05-510C50F3C5EC}")>
                <Caption("Franchise - Enabled for Inclusion")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseEnabled As New BooleanProperty(False)

                ''' <summary>
                ''' The welcome title and the three texts that follow appear in ordinal order and
                ''' default to short English phrases.
                ''' </summary>
                <Ordinal(4)>
                <ID("{885DB424-CC0C-4326-AE47-093A0EB9F4E3}")>
                <Caption("Franchise - Welcome Title")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseWelcomeTitle As New StringProperty("Welcome")

                ''' <summary>
                ''' vbLf inserts a bare line feed, so the default renders as two lines: the
                ''' greeting, then the request to pick a home store.
                ''' </summary>
                <Ordinal(5)>
                <ID("{3E347923-5C6D-49BF-AECD-A3668CD56C87}")>
                <Caption("Franchise - Select Home Store Text")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseSelectHomeStoreText As New StringProperty("Getting started is easy!" & vbLf & "Please select your home store")

                <Ordinal(6)>
                <ID("{0608AA26-80E2-441F-894E-EEFFAC9C0D50}")>
                <Caption("Franchise - Connect Button Caption")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseConnectButtonCaption As New StringProperty("CONNECT TO STORE")

                <Ordinal(7)>
                <ID("{C5FEDFAF-F47B-4A75-871F-9CCCEB4B0F2B}")>
                <Caption("Franchise - Activity Caption")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseActivityCaption As New StringProperty("Connecting you to your home store...")

                <Ordinal(8)>
                <ID("{6EFCA55F-4981-4441-A845-BC5B2F9F5D85}")>
                <Caption("Franchise - Popup Title")>
                <Access(AccessLevel.Public)>
                Public Property FranchisePopupTitle As New StringProperty("Home Store")

                ''' <summary>
                ''' This default is the longest single-line text in the node and explains that
                ''' choosing a different store may require a separate account.
                ''' </summary>
                <Ordinal(9)>
                <ID("{0B675258-BD2E-4798-BA5F-DF1814DC1D29}")>
                <Caption("Franchise - Popup Message")>
                <Access(AccessLevel.Public)>
                Public Property FranchisePopupMessage As New StringProperty("Each store is independently owned and operated. If you select a new home store, you may be prompted to create a separate account.")

                ''' <summary>
                ''' The name puts the unit in miles, and the default radius is 25.
                ''' </summary>
                <Ordinal(10)>
                <ID("{A976907C-7FCA-4CB5-BBB6-E327FCC9E1DE}")>
                <Caption("Franchise - Store Selection Radius")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseStoreSelectionRadiusInMiles As New IntegerProperty(25)

                ''' <summary>
                ''' Default text for an area with no service, kept alongside the radius setting that
                ''' bounds the store search.
                ''' </summary>
                <Ordinal(11)>
                <ID("{22EAB7E8-ABBE-4C03-A309-727B5BB3960C}")>
                <Caption("Franchise - Service Is Not Available Message")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseServiceIsNotAvailableMessage As New StringProperty("Sorry, service is not available in this area.")

                <Ordinal(12)>
                <ID("{F1BBD86E-9A38-4ECB-91E9-F26557DEB2CF}")>
                <Caption("Franchise - Search Location Hint")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseSearchLocationHint As New StringProperty("Current search location")

                ''' <summary>
                ''' Defaults to False; the caption describes hiding stores that lack latitude and
                ''' longitude values when this is set.
                ''' </summary>
                <Ordinal(13)>
                <ID("{12C49FD0-607C-4956-B1E3-8395D2A85284}")>
                <Caption("Franchise - Hide Stores Without Lat/Longs")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseHideStoresWithoutLatLongs As New BooleanProperty(False)

                <Ordinal(14)>
                <ID("{1F5D8C8F-9EE6-44A3-948F-6B3BBD4A89D6}")>
                <Caption("Franchise - Modify Location Permissions Caption")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseModifyLocationPermissionsCaption As New StringProperty("Location access is not allowed.")

                ''' <summary>
                ''' The two vbLf constants leave a blank line between the explanation and the
                ''' advice. The trailing &amp; with an implicit line continuation joins both parts
                ''' into one default string.
                ''' </summary>
                <Ordinal(15)>
                <ID("{873B8F59-EA2F-4BBE-A417-3A3375B547EA}")>
                <Caption("Franchise - Modify Location Permissions Message")>
                <Access(AccessLevel.Public)>
                Public Property FranchiseModifyLocationPermissionsMessage As New StringProperty("Sorry, but your location is currently unavailable. Please check your Location Services permissions settings." & vbLf & vbLf &
                                                                                            "If you'd like to modify permissions, you’ll have to go to your device settings.")

            End Class

            ''' <summary>
            ''' Settings for card tokenization against an external payment gateway. They hold an
            ''' enabling flag that is False by default, the API root address, a secret and public
            ''' key pair, and the error text shown when tokenization does not succeed.
            ''' </summary>
            Public Class CreditCardSettingsNode
                Inherits MetaStoreContainer

                <Ordinal(1)>
                <ID("{DF3E58F7-D3EA-4D33-BA63-A1CAFA0696CB}")>
                <Caption("Tokenization Enabled")>
                <Access(AccessLevel.Public)>
                Public Property TokenizationEnabled As New BooleanProperty(False)

                <Ordinal(1)>
                <ID("{1EC16505-17DA-4977-A76B-9680DABD342C}")>
                <Caption("Clearent API Root URL")>
                <Access(AccessLevel.Public)>
                Public Property ClearentAPIRootURL As New StringProperty("https://gateway-sb.clearent.net")

                <Ordinal(2)>
                <ID("{4FCC491F-5A00-4D72-8E15-4EA1506B3766}")>
                <Caption("Clearent API Secret Key")>
                <Access(AccessLevel.Public)>
                Public Property ClearentAPISecretKey As New StringProperty("YOUR_CLEARENT_API_SECRET_KEY")

                ''' <summary>
                ''' The public key is declared beside the secret key with the same string type and
                ''' access level, so both are read the same way.
                ''' </summary>
                <Ordinal(3)>
                <ID("{12C9FEB5-19B8-4324-A40B-882A8CFB8AE4}")>
                <Caption("Clearent API Public Key")>
                <Access(AccessLevel.Public)>
                Public Property ClearentAPIPublicKey As New StringProperty("YOUR_CLEARENT_API_PUBLIC_KEY")


                ''' <summary>
                ''' Default message for a failed tokenization, constructed with English text like
                ''' the other user-facing strings.
                ''' </summary>
                <Ordinal(4)>
                <ID("{07C20EEA-4957-4AC0-89DC-7A8249C569A2}")>
                <Caption("Clearent API Error Text")>
                <Access(AccessLevel.Public)>
                Public Property ClearentAPIErrorText As New StringProperty("Unable to tokenize card.")
            End Class

            Partial Public Class FirebaseAnalyticsNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Toggle for the analytics integration, off by default.
                ''' </summary>
                <Ordinal(1)>
                <ID("{F10DEEE2-08F7-4232-9BC9-2758F19DD812}")>
                <Caption("Use Firebase Analytics")>
                <Access(AccessLevel.Public)>
                Public Property FirebaseAnalyticsEnabled As New BooleanProperty(False)

                ''' <summary>
                ''' This is the only MultiLineStringProperty in these nodes, and it is declared
                ''' without a default. Its caption names the plist configuration file.
                ''' </summary>
                <Ordinal(2)>
                <ID("{1A15556F-9F51-4F34-A894-C82737C61975}")>
                <Caption("GoogleService-Info.plist")>
                <Access(AccessLevel.Public)>
                Public Property FirebaseAnalyticsGoogleServiceInfoPlist As MultiLineStringProperty

            End Class

        End Class

    End Class

End Namespace
