' Declares the mobile client's system-level settings tree as nested MetaStoreContainer classes,
' covering API credentials, CustomerConnect addresses, alert captions and child nodes for
' locality, notifications, local authentication, franchise, credit card and analytics settings.
' Each setting is a property carrying Ordinal, ID and Caption attributes, and on some, Access and
' HiddenComponent attributes, so its metadata sits on the declaration itself. LocalitySettingsNode
' gives its members starting values through property initializers, and its constructor then fills
' two mask dictionaries. NotificationSettingsNode's constructor assigns one template property.
' Nothing here reads or saves setting values.
Imports System.Resources
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
 Inherits MetaStoreContainer

    Partial Public Shadows Class SystemSettingsNode
        Inherits MetaStoreContainer

        ''' <summary>
        ''' Shadows hides any member named SystemSettingsNode inherited from MetaStoreContainer, so
        ''' this name resolves to this nested class inside AppSettings. APIAccountKey and
        ''' APISecurityID are the only StringProperty members of this class that pair
        ''' SystemAdministrator access with HiddenComponent(True).
        ''' </summary>
        <Ordinal(2)> <ID("{3CECD8BD-AF30-4509-A948-72DDBFF73B5C}")>
        <Caption("API Account Key")>
        <Access(AccessLevel.SystemAdministrator)>
        <HiddenComponent(True)>
        Public Property APIAccountKey As StringProperty

        <Ordinal(3)> <ID("{B9FBC32F-C773-4835-86A7-0E6D63859642}")>
        <Caption("API Security ID")>
        <Access(AccessLevel.SystemAdministrator)>
        <HiddenComponent(True)>
        Public Property APISecurityID As StringProperty

        ''' <summary>
        ''' The CustomerConnect members (root, reset-password and signup URLs, plus tenant) are
        ''' declared without initializers, unlike the locality members further down.
        ''' </summary>
        <Ordinal(4)> <ID("{2735209F-7332-431F-943C-15A889B30AE1}")>
        <Caption("CustomerConnect Root URL")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property CCURL As StringProperty

        <Ordinal(5)> <ID("{5F7180E3-8A52-422A-AF89-F3490475BCDF}")>
        <Caption("CustomerConnect Reset Password URL")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property CCResetPasswordURL As StringProperty

        <Ordinal(5)> <ID("{2E471B63-AC3B-4CD0-9DDB-2B70A843EAC3}")>
        <Caption("CustomerConnect Signup URL")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property CCSignupURL As StringProperty

        <Ordinal(6)> <ID("{00D5A709-1BDB-4706-AF34-7B6883166D22}")>
        <Caption("CustomerConnect Tenant")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property CCTenant As StringProperty

        ''' <summary>
        ''' Typed as the nested LocalitySettingsNode, so the locale values and masks set up in that
        ''' class hang beneath this single property.
        ''' </summary>
        <Ordinal(7)> <ID("{FDA88ECD-BFED-46B0-B08A-5D36C60A71A2}")>
        <Caption("Locality Settings")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property Locality As LocalitySettingsNode

        ''' <summary>
        ''' The four alert caption members are plain StringProperty values restricted to
        ''' SystemAdministrator access, with no HiddenComponent attribute.
        ''' </summary>
        <Ordinal(8)> <ID("{FFD585CD-BA51-4EA2-9189-D586D51D544E}")>
        <Caption("System Notification Alert Caption")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property SystemNotificationAlertCaption As StringProperty

        <Ordinal(9)> <ID("{AA8E1CFE-05F9-4855-BEC4-088ABA98BA50}")>
        <Caption("System Error Alert Caption")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property SystemErrorAlertCaption As StringProperty

        <Ordinal(10)> <ID("{5BB0F837-5980-4D9B-A730-824B559C6D3D}")>
        <Caption("System Error Alert Close Button Caption")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property SystemErrorAlertCloseButtonBaption As StringProperty

        <Ordinal(11)> <ID("{75F23C2B-6DB6-4741-B729-CAE67770093C}")>
        <Caption("System Error Alert Clear Button Caption")>
        <Access(AccessLevel.SystemAdministrator)>
        Public Property SystemErrorAlertClearButtonCaption As StringProperty

        ''' <summary>
        ''' From this member to the end of the class, none of the five child nodes carries an Access
        ''' attribute, and only this one is marked HiddenComponent.
        ''' </summary>
        <Ordinal(12)> <ID("C15BA27F-1CC4-48B8-9E85-11ABDD0B385E")>
        <Caption("Notification Settings")>
        <HiddenComponent(True)>
        Public Property NotificationSettings As NotificationSettingsNode

        <Ordinal(13)> <ID("{7F32DADC-1E36-46C4-BD65-21D543D17806}")>
        <Caption("Local Authentication Settings")>
        Public Property LocalAuthentication As LocalAuthenticationSettingsNode

        <Ordinal(14)> <ID("{D51F7BD6-F997-48F1-87D5-0F4B3700DC96}")>
        <Caption("Franchise App Settings")>
        Public Property Franchise As FranchiseSettingsNode

        <Ordinal(15)> <ID("{E9ABFFF2-DF8B-4B28-95C9-659C38B3DB66}")>
        <Caption("Credit Card Settings")>
        Public Property CreditCard As CreditCardSettingsNode

        <Ordinal(16)> <ID("{8E5813B3-CF84-4ECE-B4DC-BE8F64FB966B}")>
        <Caption("Firebase Analytics Settings")>
        Public Property FirebaseAnalytics As FirebaseAnalyticsNode

        ''' <summary>
        ''' Groups locale-specific text, formats, currency details and input masks, with every
        ''' StringProperty declared directly on it built from a literal, Nothing and False.
        ''' </summary>
        Public Class LocalitySettingsNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' VB runs the As New property initializers before this body, so PostalCodeMasks and
            ''' PhoneMasks are already constructed when GetOrCreate is called on them. Without those
            ''' initializers these calls would hit Nothing.
            ''' </summary>
            Public Sub New()

                ' The postal dictionary gets two keys: "X1" holds a pattern of five # characters,
                ' and "X2" holds nine # characters with a hyphen after the fifth. Each pattern is
                ' passed as the third SetValue argument at ValueLevel.Model, with empty strings on
                ' either side.
                PostalCodeMasks.GetOrCreate("X1").Mask.SetValue(ValueLevel.Model, String.Empty, "#####", String.Empty)
                PostalCodeMasks.GetOrCreate("X2").Mask.SetValue(ValueLevel.Model, String.Empty, "#####-####", String.Empty)

                ' Only the "X1" key is written for phone masks, whereas the postal dictionary
                ' receives both "X1" and "X2".
                PhoneMasks.GetOrCreate("X1").Mask.SetValue(ValueLevel.Model, String.Empty, "(###) ###-####", String.Empty)

            End Sub

            <Ordinal(1)> <ID("{0480BCF2-83FE-4EF0-9B70-F1FC9E5C1321}")>
            <Caption("Locality Name (Long)")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property LocalityNameLong As New StringProperty("United State", Nothing, False)

            <Ordinal(2)> <ID("{281F43A0-8DDA-4BD0-BC58-1F970035C6FC}")>
            <Caption("Locality Name (Short)")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property LocalityNameShort As New StringProperty("USA", Nothing, False)

            <Ordinal(3)> <ID("{F3111F24-560B-4C57-88BE-E4F7737CE506}")>
            <Caption("Language")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property Language As New StringProperty("English (USA)", Nothing, False)

            <Ordinal(4)> <ID("{C9B0F317-7ADA-41BE-A068-A2B6B26C9104}")>
            <Caption("Level 2 Name")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property Level2Name As New StringProperty("State", Nothing, False)

            <Ordinal(5)> <ID("{9B7A78FC-A785-41D0-AD9C-CDF233245CB6}")>
            <Caption("Postal Code Name")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property PostalCodeName As New StringProperty("ZIP Code", Nothing, False)

            ''' <summary>
            ''' This dictionary and PhoneMasks are the only members here with an ItemID GUID in
            ''' addition to ID, and both hold MaskSettingsNode entries keyed by string.
            ''' </summary>
            <Ordinal(6)> <ID("{03DEF91A-2FA5-408C-82D1-272924CD991C}")>
            <ItemID("{8E551E87-D9BB-4044-A336-B9A93CB15910}")>
            <Caption("Postal Code Masks")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property PostalCodeMasks As New MetaStoreDictionary(Of MaskSettingsNode)

            ''' <summary>
            ''' These three literals follow .NET custom format syntax. Read that way, "h:mm tt"
            ''' shows 21:05 as 9:05 PM, and "dddd" gives the full weekday name.
            ''' </summary>
            <Ordinal(7)> <ID("{1B4E5FAA-AE0D-4098-8752-5FE04A1B431B}")>
            <Caption("Date Format")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property DateFormat As New StringProperty("MM/dd/yyyy", Nothing, False)

            <Ordinal(8)> <ID("{1D4AE7DF-12CE-4ECD-8806-6471FF1F0AE3}")>
            <Caption("Time Format")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property TimeFormat As New StringProperty("h:mm tt", Nothing, False)

            <Ordinal(9)> <ID("{E5ECAB8B-BD27-40C9-BCDF-0C3FB05CEF76}")>
            <Caption("Weekday Format")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property WeekdayFormat As New StringProperty("dddd", Nothing, False)

            <Ordinal(10)> <ID("{85EE90A6-5052-4A4A-9768-57FF1118F0E6}")>
            <Caption("Currency Name (Singular)")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property CurrencyNameSingular As New StringProperty("dollar", Nothing, False)

            <Ordinal(11)> <ID("{E57448EE-389E-4134-B5F6-52716B011F14}")>
            <Caption("Currency Name (Plural)")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property CurrencyNamePlural As New StringProperty("dollars", Nothing, False)

            <Ordinal(12)> <ID("{585E28A5-2B72-40F4-B240-75B9C597A944}")>
            <Caption("Currency Symbol")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property CurrencySymbol As New StringProperty("$", Nothing, False)

            ''' <summary>
            ''' This is the one IntegerProperty in the class, and unlike the string members it is
            ''' constructed with just the value 2.
            ''' </summary>
            <Ordinal(13)> <ID("{569C6258-4A3D-4148-8CA1-FC00934A9C4F}")>
            <Caption("Digits After Decimal")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property DigitsAfterDecimal As New IntegerProperty(2)

            <Ordinal(14)> <ID("{E1E90388-76F7-4936-8741-17A8BDDA106B}")>
            <Caption("Digit Grouping Symbol")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property DigitGroupingSymbol As New StringProperty(",", Nothing, False)

            ''' <summary>
            ''' PhoneMasks follows the same shape as PostalCodeMasks, so a new key added in the
            ''' constructor needs only another GetOrCreate line there.
            ''' </summary>
            <Ordinal(15)> <ID("{42C495AC-0508-49D5-B3C9-B49CE8925A96}")>
            <ItemID("{4148BF00-597B-4A1E-A8FD-63AC71D718FF}")>
            <Caption("Phone Masks")>
            <Access(AccessLevel.SystemAdministrator)>
            <HiddenComponent(True)>
            Public Property PhoneMasks As New MetaStoreDictionary(Of MaskSettingsNode)

            ''' <summary>
            ''' This mask and DisableAllValidations are the two locality members without
            ''' HiddenComponent. This mask is a single string rather than a keyed dictionary like
            ''' the postal and phone masks.
            ''' </summary>
            <Ordinal(16)> <ID("{A4F68DB1-69E4-4743-8E09-ADA890CAA568}")>
            <Caption("Credit Card Expiration Mask")>
            <Access(AccessLevel.SystemAdministrator)>
            Public Property CreditCardExpirationMask As New StringProperty("##/##", Nothing, False)

            ''' <summary>
            ''' Passes "" as the middle constructor argument, where the StringProperty members pass
            ''' Nothing.
            ''' </summary>
            <Ordinal(17)> <ID("{FCBD09B3-FD6D-44DE-9871-E49266FC0CA9}")>
            <Caption("Disable All Validations")>
            <Access(AccessLevel.SystemAdministrator)>
            Public Property DisableAllValidations As New BooleanProperty(False, "", False)


            ''' <summary>
            ''' Each dictionary entry wraps one Mask string, built with the parameterless
            ''' StringProperty constructor. The LocalitySettingsNode constructor writes its patterns
            ''' into this member.
            ''' </summary>
            Public Class MaskSettingsNode
                Inherits MetaStoreContainer

                <Ordinal(1)> <ID("{EF025DDA-30C3-4B73-A361-92E270BCD54F}")>
                <Caption("Mask")>
                <Access(AccessLevel.SystemAdministrator)>
                Public Property Mask As New StringProperty

            End Class

        End Class

        Partial Public Class NotificationSettingsNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Runs on every construction of this node, so each new instance starts with a fresh
            ''' StringProperty holding the literal text, with Nothing and False as the remaining
            ''' arguments.
            ''' </summary>
            Public Sub New()
                SilentTemplate_Android = New StringProperty("TEMPLATE GOES HERE", Nothing, False)
            End Sub

        End Class

    End Class

End Class
End Namespace
