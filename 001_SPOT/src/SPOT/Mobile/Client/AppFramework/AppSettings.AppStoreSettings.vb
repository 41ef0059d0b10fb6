' Defines the mobile client's settings tree as nested MetaStoreContainer nodes. AppSettings is the
' root, and AppStoreSettingsNode is one branch holding store listing text, images, credentials and
' company contact fields. Each child node or setting property carries framework attributes: an
' ordinal, ID and caption, and on some an access level, required flag, size, tag or excluded
' components. The constructors supply default values. The root constructor creates the System node
' before the Helpers object that receives the root, and the branch constructor fills defaults for
' only some of its properties.
Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits SYTANOR.AppFramework.MetaStoreContainer

    ''' <summary>
    ''' Order matters here: System is set before SettingsHelpers is handed Me, so if that helper
    ''' reads System during its own construction it finds a node rather than Nothing. This
    ''' constructor assigns only System and Helpers; Views and AppStoreSettings get no value in it.
    ''' </summary>
    Public Sub New()
        System = New SystemSettingsNode()
        Helpers = New SettingsHelpers(Me)
    End Sub

    ''' <summary>
    ''' These overrides use auto-property initializers, which run before the constructor body, so
    ''' AccessLevel, InstanceID, Caption and Ordinal already hold these values when New assigns
    ''' System and Helpers.
    ''' </summary>
    Public Overrides Property AccessLevel As SYTANOR.AppFramework.AccessLevel = SYTANOR.AppFramework.AccessLevel.Standard
    ''' <summary>
    ''' InstanceID is a fixed parsed literal, so every AppSettings instance reports the same ID;
    ''' Guid.Parse would throw at construction if the literal were malformed.
    ''' </summary>
    Public Overrides Property InstanceID As Guid = Guid.Parse("71CC281D-2F5B-45FF-B916-01EEFFCAC76A")
    Public Overrides Property Caption As String = "App Settings"
    Public Overrides Property Ordinal As Integer = 1

    ''' <summary>
    ''' The three child nodes are numbered 1 to 3 in declaration order. Views is the only one at
    ''' Standard access, the same level the root declares for itself; the two below are marked
    ''' System.
    ''' </summary>
    <SYTANOR.AppFramework.OrdinalAttribute(1), SYTANOR.AppFramework.IDAttribute("{9E8FBD44-7C67-4491-B498-61B83F30DDE8}"), SYTANOR.AppFramework.CaptionAttribute("View Settings"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.Standard)>
    Public Property Views As ViewSettingsNode

    <SYTANOR.AppFramework.OrdinalAttribute(2), SYTANOR.AppFramework.IDAttribute("{0AEDD65D-B1A6-4217-A166-3459D58D8F83}"), SYTANOR.AppFramework.CaptionAttribute("AppStore Settings"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
    Public Property AppStoreSettings As AppStoreSettingsNode

    <SYTANOR.AppFramework.OrdinalAttribute(3), SYTANOR.AppFramework.IDAttribute("{3E836506-58E0-419B-AB08-D638E57DA4E1}"), SYTANOR.AppFramework.CaptionAttribute("System Settings"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
    Public Property System As SystemSettingsNode

    ''' <summary>
    ''' Helpers carries no attributes, unlike the three nodes above, so it has no ordinal, ID or
    ''' caption of its own.
    ''' </summary>
    Public Property Helpers As SettingsHelpers

    Partial Public Class AppStoreSettingsNode
        Inherits SYTANOR.AppFramework.MetaStoreContainer

        ''' <summary>
        ''' Eleven of the twenty-six properties below get defaults here. AppShortTitle, the icon and
        ''' screenshot nodes, the image and byte-array properties, and the remaining key and ID
        ''' properties are not assigned in this constructor.
        ''' </summary>
        Public Sub New()
            ' StringProperty takes the default text followed by Nothing and False, the same
            ' argument pattern used for every StringProperty and MultiLineStringProperty default
            ' in this constructor.
            AppTitle = New SYTANOR.AppFramework.StringProperty("My Dry Cleaner", Nothing, False)
            ' This is a plain string, not an interpolated one, so its braces stay as typed and the
            ' token in it reads {{COMPANYNAME}}.
            AppStoreShortDescription = New SYTANOR.AppFramework.MultiLineStringProperty("Manage your {{COMPANYNAME}} account, request service, and view latest specials!", Nothing, False)
            ' Inside an interpolated string a literal brace is written doubled, so
            ' {{{{COMPANYNAME}}}} produces {{COMPANYNAME}}, the same token as in the short
            ' description. The {vbLf} holes insert line feeds, giving a blank line between
            ' paragraphs and one line per numbered feature. Edits must keep the braces doubled, or
            ' a single pair would be read as an interpolation hole.
            AppStoreFullDescription = New SYTANOR.AppFramework.MultiLineStringProperty(
                $"{{{{COMPANYNAME}}}} Mobile provides instant access to your personal {{{{COMPANYNAME}}}} account and customer information, giving you the ability to track your orders as they are processed, view your cleaning history and receipts, and much more. Schedule a free on-demand route pickup or simply let the store know that you will be in to grab your items—all with the push of a button.  {{{{COMPANYNAME}}}} Mobile will even notify you when your order is ready for pickup, as well as pass along any special information or promotion.{vbLf}{vbLf}Features listed below are subject to the specific operating polices of your Dry Cleaner:{vbLf}{vbLf}1) Track your orders in process and view past order history, and receipts.{vbLf}2) Request a free On-Demand route pickup.{vbLf}3) Notify the {{{{COMPANYNAME}}}} store that you are on your way to pick up your ready orders.  They’ll pull and have them available when you walk in.{vbLf}4) View your customer account information, including your contact information, payment methods, cleaning preferences, etc.{vbLf}5) Quickly contact {{{{COMPANYNAME}}}} by phone or email and access their website all directly from your device.{vbLf}6) Receive automatic notifications when your orders are ready for pickup notifications, complete with order count and descriptions.{vbLf}7) Refer a friend and receive credit towards your next cleaning service.", Nothing, False)
            Android_GoogleMapAPIKey = New SYTANOR.AppFramework.StringProperty("YOUR_GOOGLE_MAPS_API_KEY", Nothing, False)
            ' PasswordProperty takes only the default value and a flag, one argument fewer than
            ' StringProperty.
            IOS_PushCertPassword = New SYTANOR.AppFramework.PasswordProperty("YOUR_PUSH_CERT_PASSWORD", False)
            CompanyMainURL = New SYTANOR.AppFramework.StringProperty("https://www.posvendor.example", Nothing, False)
            CompanyMarketingURL = New SYTANOR.AppFramework.StringProperty("https://www.posvendor.example/sales", Nothing, False)
            CompanyEmail = New SYTANOR.AppFramework.StringProperty("sales@posvendor.example", Nothing, False)
            CompanyPhone = New SYTANOR.AppFramework.StringProperty("555-010-0100", Nothing, False)
            CompanyCopyright = New SYTANOR.AppFramework.StringProperty($"©{Date.Now.Year} Example Vendor Inc.", Nothing, False)
            AppStoreKeywords = New SYTANOR.AppFramework.StringProperty("Dry Cleaning, Shopping", Nothing, False)
        End Sub

        ''' <summary>
        ''' Ordinals in this node run 1 to 26 without gaps, in declaration order, so a new property
        ''' would take 27 and a fresh ID. AppTitle, AppShortTitle and the two descriptions are the
        ''' only properties tagged LANG.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(1), SYTANOR.AppFramework.IDAttribute("{11281AF2-9DD3-4AC0-8E3A-DD87C151F8AF}"), SYTANOR.AppFramework.CaptionAttribute("App Title"), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.Tag("LANG")>
        Public Property AppTitle As SYTANOR.AppFramework.StringProperty

        ''' <summary>
        ''' Unlike AppTitle, this required, LANG-tagged title receives no constructor default.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(2), SYTANOR.AppFramework.IDAttribute("{F7B2E20F-D3DE-4BF5-A489-F1610BF88049}"), SYTANOR.AppFramework.CaptionAttribute("App Short Title"), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.Tag("LANG")>
        Public Property AppShortTitle As SYTANOR.AppFramework.StringProperty

        ''' <summary>
        ''' AppIcons and ScreenShots are nested container nodes rather than single values, and both
        ''' are marked required.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(3), SYTANOR.AppFramework.IDAttribute("{9CECAA07-EBF1-4D65-B559-FE0B7097EE5C}"), SYTANOR.AppFramework.CaptionAttribute("App Icons"), SYTANOR.AppFramework.RequiredAttribute(True)>
        Public Property AppIcons As AppStoreIconsSettingsNode

        <SYTANOR.AppFramework.OrdinalAttribute(4), SYTANOR.AppFramework.IDAttribute("{83CAB1AF-96B2-4471-A3BB-8589EC5022F7}"), SYTANOR.AppFramework.CaptionAttribute("App Screen Shots"), SYTANOR.AppFramework.RequiredAttribute(True)>
        Public Property ScreenShots As AppStoreScreenShotsSettingsNode

        ''' <summary>
        ''' ExcludeComponentsAttribute takes one string that joins IOS and ANDROID with a tilde.
        ''' Every property in this node that carries the attribute uses that same value.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(5), SYTANOR.AppFramework.IDAttribute("{5B74BF23-E346-4FD9-B001-403383789187}"), SYTANOR.AppFramework.CaptionAttribute("App Store Short Description"), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.Tag("LANG"),
            SYTANOR.AppFramework.ExcludeComponentsAttribute("IOS~ANDROID")>
        Public Property AppStoreShortDescription As SYTANOR.AppFramework.MultiLineStringProperty

        ''' <summary>
        ''' Besides the attributes shared with the short description, this adds MaxLength(4000), the
        ''' only length limit declared in the node.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(6), SYTANOR.AppFramework.IDAttribute("{C6580407-1B3A-4C94-A477-9BA6B88457F4}"), SYTANOR.AppFramework.CaptionAttribute("App Store Full Description"), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.Tag("LANG"), SYTANOR.AppFramework.MaxLength(4000),
            SYTANOR.AppFramework.ExcludeComponentsAttribute("IOS~ANDROID")>
        Public Property AppStoreFullDescription As SYTANOR.AppFramework.MultiLineStringProperty

        ''' <summary>
        ''' The size appears in three places: the caption, RequiredSizeAttribute(1024, 500), and the
        ''' file name in ResourceKey under Icons. Changing the required size means keeping all three
        ''' in step.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(7), SYTANOR.AppFramework.IDAttribute("{164BC7E6-0C98-4980-BD64-93A1B8C03E9D}"), SYTANOR.AppFramework.CaptionAttribute("Android Feature Graphic (1024x500)"), SYTANOR.AppFramework.RequiredSizeAttribute(1024, 500), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.ResourceKey("Icons\FeatureGraphic_1024x500"),
            SYTANOR.AppFramework.ExcludeComponentsAttribute("IOS~ANDROID")>
        Public Property Android_FeatureGraphic As SYTANOR.AppFramework.ImageProperty

        ''' <summary>
        ''' The three Android keys are at System access and none is marked required; only the Maps
        ''' key gets a constructor default.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(8), SYTANOR.AppFramework.IDAttribute("{D0FEA1DC-3F48-4B79-A781-B2C791D33EAC}"), SYTANOR.AppFramework.CaptionAttribute("Android Google Cloud Messaging API Key"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property Android_GoogleCloudMessagingAPIKey As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(9), SYTANOR.AppFramework.IDAttribute("{0B1330A9-4AE0-4A1E-979C-87B42C5579FA}"), SYTANOR.AppFramework.CaptionAttribute("Android Google Cloud Messaging Sender ID"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property Android_GoogleCloudMessagingSenderID As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(10), SYTANOR.AppFramework.IDAttribute("{C0E5A729-2FF6-48A1-98F6-6A8120E415D5}"), SYTANOR.AppFramework.CaptionAttribute("Android Google Map API Key"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property Android_GoogleMapAPIKey As SYTANOR.AppFramework.StringProperty

        ''' <summary>
        ''' The push certificate is held as raw bytes in a ByteArrayProperty. It and its password
        ''' are the only two properties marked HiddenComponent, and both are required and at System
        ''' access.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(11), SYTANOR.AppFramework.IDAttribute("{FE88AD84-22CE-40A5-AFBF-21FBDDD04E47}"), SYTANOR.AppFramework.CaptionAttribute("IOS Push Notification Certificate"), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System),
            SYTANOR.AppFramework.HiddenComponent(True)>
        Public Property IOS_PushCert As SYTANOR.AppFramework.ByteArrayProperty

        <SYTANOR.AppFramework.OrdinalAttribute(12), SYTANOR.AppFramework.IDAttribute("{CE167E4B-11E8-4A81-8753-2461688F04AD}"), SYTANOR.AppFramework.CaptionAttribute("IOS Push Notification Certificate Password"), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System),
            SYTANOR.AppFramework.HiddenComponent(True)>
        Public Property IOS_PushCertPassword As SYTANOR.AppFramework.PasswordProperty

        <SYTANOR.AppFramework.OrdinalAttribute(13), SYTANOR.AppFramework.IDAttribute("{CCD760B9-FEEF-4C91-9CBB-24DB30379DC1}"), SYTANOR.AppFramework.CaptionAttribute("IOS Marketing Icon (1024x1024)"), SYTANOR.AppFramework.RequiredSizeAttribute(1024, 1024), SYTANOR.AppFramework.RequiredAttribute(True), SYTANOR.AppFramework.ResourceKey("Icons\IOSMarketingIcon_1024x1024"),
            SYTANOR.AppFramework.ExcludeComponentsAttribute("IOS~ANDROID")>
        Public Property IOS_MarketingIcon As SYTANOR.AppFramework.ImageProperty

        ''' <summary>
        ''' The developer account user name uses StringKeyProperty rather than StringProperty, as do
        ''' the two Facebook fields and the test account user name.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(14), SYTANOR.AppFramework.IDAttribute("{869E1F6E-FAEA-4639-93FF-7BF13C4EB8EF}"), SYTANOR.AppFramework.CaptionAttribute("IOS Developer Account User Name"),
            SYTANOR.AppFramework.ExcludeComponentsAttribute("IOS~ANDROID"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property IOS_DeveloperAccountUserName As SYTANOR.AppFramework.StringKeyProperty

        <SYTANOR.AppFramework.OrdinalAttribute(15), SYTANOR.AppFramework.IDAttribute("{092211C2-5E64-4FA6-BFBD-82847C60F33C}"), SYTANOR.AppFramework.CaptionAttribute("IOS Developer Account Password"),
            SYTANOR.AppFramework.ExcludeComponentsAttribute("IOS~ANDROID"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property IOS_DeveloperAccountPassword As SYTANOR.AppFramework.PasswordProperty

        ''' <summary>
        ''' Both team IDs are plain StringProperty values at System access with no constructor
        ''' default.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(16), SYTANOR.AppFramework.IDAttribute("{7125217A-A946-4A74-B468-15614768BC14}"), SYTANOR.AppFramework.CaptionAttribute("IOS Developer Team ID"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property IOSDeveloperTeamID As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(17), SYTANOR.AppFramework.IDAttribute("{FC10D078-33D6-433C-8FD8-9AC8B22A1143}"), SYTANOR.AppFramework.CaptionAttribute("IOS App Store Connect Team ID"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property IOSAppStoreConnectTeamID As SYTANOR.AppFramework.StringProperty

        ''' <summary>
        ''' Ordinals 18 to 23 are the only properties in this node that declare Standard access, and
        ''' each of them gets a default in the constructor.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(18), SYTANOR.AppFramework.IDAttribute("{67571BB1-BF79-488A-B5BC-0FEABF67334D}"), SYTANOR.AppFramework.CaptionAttribute("Company Main Website"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.Standard)>
        Public Property CompanyMainURL As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(19), SYTANOR.AppFramework.IDAttribute("{ED43108D-4B3F-46AA-ABDA-5E5ACC5CB7F1}"), SYTANOR.AppFramework.CaptionAttribute("Company Marketing Website"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.Standard)>
        Public Property CompanyMarketingURL As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(20), SYTANOR.AppFramework.IDAttribute("{732E1A1C-8E03-4D9D-83CE-7538089B0AC3}"), SYTANOR.AppFramework.CaptionAttribute("Company Email"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.Standard)>
        Public Property CompanyEmail As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(21), SYTANOR.AppFramework.IDAttribute("{F6FCCA39-DEBE-4D2A-BA72-17A718FF5E8E}"), SYTANOR.AppFramework.CaptionAttribute("Company Phone"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.Standard)>
        Public Property CompanyPhone As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(22), SYTANOR.AppFramework.IDAttribute("{FB4FA60A-610D-49C7-87F1-83793AA989FC}"), SYTANOR.AppFramework.CaptionAttribute("Company Copyright"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.Standard)>
        Public Property CompanyCopyright As SYTANOR.AppFramework.StringProperty

        <SYTANOR.AppFramework.OrdinalAttribute(23), SYTANOR.AppFramework.IDAttribute("{374608B1-6A60-4025-AAA2-326FE99EC2CA}"), SYTANOR.AppFramework.CaptionAttribute("App Store Keywords"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.Standard)>
        Public Property AppStoreKeywords As SYTANOR.AppFramework.StringProperty

        ''' <summary>
        ''' The last three properties are StringKeyProperty values at System access, and none gets a
        ''' constructor default.
        ''' </summary>
        <SYTANOR.AppFramework.OrdinalAttribute(24), SYTANOR.AppFramework.IDAttribute("{EED4BFC6-B956-478C-A058-7A49965FE95D}"), SYTANOR.AppFramework.CaptionAttribute("Facebook App ID"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property Facebook_AppID As SYTANOR.AppFramework.StringKeyProperty

        <SYTANOR.AppFramework.OrdinalAttribute(25), SYTANOR.AppFramework.IDAttribute("{F393736A-DD78-40F0-ADAA-CB7A06075CBA}"), SYTANOR.AppFramework.CaptionAttribute("Facebook App Display Name"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property Facebook_AppDisplayName As SYTANOR.AppFramework.StringKeyProperty

        <SYTANOR.AppFramework.OrdinalAttribute(26), SYTANOR.AppFramework.IDAttribute("{7F2D6D69-0060-43F3-BEB5-C6CF922AE366}"), SYTANOR.AppFramework.CaptionAttribute("Test Account User Name"), SYTANOR.AppFramework.Access(SYTANOR.AppFramework.AccessLevel.System)>
        Public Property TestAccountUserName As SYTANOR.AppFramework.StringKeyProperty

    End Class

End Class
End Namespace
