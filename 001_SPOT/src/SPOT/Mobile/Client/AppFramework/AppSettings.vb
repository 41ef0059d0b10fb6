' Declares app store and system settings as attribute-decorated properties on nested
' MetaStoreContainer classes, and adds a helper that fills a text token from those settings. Each
' property's metadata travels in its attributes: a display order (Ordinal), a GUID (ID), a label
' (Caption), an access level, and for images a pixel size, a required flag, a resource key and an
' ExcludeComponents value. SettingsHelpers keeps the AppSettings root it is built with and reads
' company and app title values from it when resolving tokens. The helper does no work until
' ResolveKnownTokens is called.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework

    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class AppStoreSettingsNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Ordinals 27 to 29 place these three properties after any lower-numbered ones in the
            ''' same node. Each ID GUID in this file is distinct, so give any new property a fresh
            ''' one rather than copying a block unchanged.
            ''' </summary>
            <Ordinal(27)>
            <ID("{42523509-8C54-44B4-83F4-7E82656E1236}")>
            <Caption("Test Account Password")>
            <Access(AccessLevel.Protected)>
            Public Property TestAccountPassword As PasswordProperty

            ''' <summary>
            ''' Like the password above, this override is marked AccessLevel.Protected rather than
            ''' left open.
            ''' </summary>
            <Ordinal(28)>
            <ID("{5546F571-3EEF-4762-A377-8D1E55FD2E9D}")>
            <Caption("IOS App Suffix Override")>
            <Access(AccessLevel.Protected)>
            Public Property IOSAppSuffixOverride As StringProperty

            <Ordinal(29)>
            <ID("{93D58815-66C5-4AC3-9398-806A397C4975}")>
            <Caption("Android App Suffix Override")>
            <Access(AccessLevel.Protected)>
            Public Property AndroidAppSuffixOverride As StringProperty

            ''' <summary>
            ''' Twelve required square icons, ordered 1 to 12 by ascending size from 29 to 1024
            ''' pixels.
            ''' </summary>
            Public Class AppStoreIconsSettingsNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' RequiredSize takes width then height in pixels, and the Caption repeats the
                ''' size, so change both together. The ResourceKey uses "x" (Icon_29x29) while the
                ''' property name uses an underscore (Icon_29_29), so neither can be derived from
                ''' the other by a plain text swap.
                ''' </summary>
                <Ordinal(1)>
                <ID("{8AC99933-3CA4-45DC-B3EC-1121B095FCED}")>
                <Caption("29x29 Icon")>
                <RequiredSize(29, 29)>
                <Required(True)>
                <ResourceKey("Icons\Icon_29x29")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_29_29 As ImageProperty

                ''' <summary>
                ''' Same pattern as the 29x29 icon: required, square, and the same ExcludeComponents
                ''' value as every other image in this file.
                ''' </summary>
                <Ordinal(2)>
                <ID("{26E09F52-8C36-4A63-916E-1CA631E21E59}")>
                <Caption("40x40 Icon")>
                <RequiredSize(40, 40)>
                <Required(True)>
                <ResourceKey("Icons\Icon_40x40")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_40_40 As ImageProperty

                <Ordinal(3)>
                <ID("{74F4E854-2B22-4A3E-8940-CC82FE7F7147}")>
                <Caption("58x58 Icon")>
                <RequiredSize(58, 58)>
                <Required(True)>
                <ResourceKey("Icons\Icon_58x58")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_58_58 As ImageProperty

                <Ordinal(4)>
                <ID("{1A118533-7B5A-4745-93DC-B983C0794187}")>
                <Caption("76x76 Icon")>
                <RequiredSize(76, 76)>
                <Required(True)>
                <ResourceKey("Icons\Icon_76x76")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_76_76 As ImageProperty

                <Ordinal(5)>
                <ID("{DDC23BB1-E5DD-4443-BB1D-A3A7B5DC79F1}")>
                <Caption("80x80 Icon")>
                <RequiredSize(80, 80)>
                <Required(True)>
                <ResourceKey("Icons\Icon_80x80")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_80_80 As ImageProperty

                <Ordinal(6)>
                <ID("{B50BC98C-DC94-41CE-97A3-DDFA907E35F6}")>
                <Caption("87x87 Icon")>
                <RequiredSize(87, 87)>
                <Required(True)>
                <ResourceKey("Icons\Icon_87x87")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_87_87 As ImageProperty

                <Ordinal(7)>
                <ID("{C6D01EDC-0C75-4CB0-9423-ADFCD7A7ED6C}")>
                <Caption("120x120 Icon")>
                <RequiredSize(120, 120)>
                <Required(True)>
                <ResourceKey("Icons\Icon_120x120")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_120_120 As ImageProperty

                <Ordinal(8)>
                <ID("{AD9C82C0-4824-4B2D-8638-E29CB781C8E2}")>
                <Caption("152x152 Icon")>
                <RequiredSize(152, 152)>
                <Required(True)>
                <ResourceKey("Icons\Icon_152x152")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_152_152 As ImageProperty

                <Ordinal(9)>
                <ID("{B29C9B72-96D6-49B5-A47D-26F687B75D90}")>
                <Caption("167x167 Icon")>
                <RequiredSize(167, 167)>
                <Required(True)>
                <ResourceKey("Icons\Icon_167x167")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_167_167 As ImageProperty

                <Ordinal(10)>
                <ID("{586900C4-1FBE-45ED-92FA-238AB8B5303F}")>
                <Caption("180x180 Icon")>
                <RequiredSize(180, 180)>
                <Required(True)>
                <ResourceKey("Icons\Icon_180x180")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_180_180 As ImageProperty

                ''' <summary>
                ''' 512x512 and 1024x1024 sit at the end of the order because the ordinals follow
                ''' size, not platform.
                ''' </summary>
                <Ordinal(11)>
                <ID("{3D2BDDB9-8E01-48BC-9EF2-8DC737EF4243}")>
                <Caption("512x512 Icon")>
                <RequiredSize(512, 512)>
                <Required(True)>
                <ResourceKey("Icons\Icon_512x512")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_512_512 As ImageProperty

                <Ordinal(12)>
                <ID("{CD166B86-F13C-4C54-BC99-C9449E157E77}")>
                <Caption("1024x1024 Icon")>
                <RequiredSize(1024, 1024)>
                <Required(True)>
                <ResourceKey("Icons\Icon_1024x1024")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property Icon_1024_1024 As ImageProperty

            End Class

            ''' <summary>
            ''' Ten required screenshots in two size groups: five phone images at 1242x2208 and five
            ''' tablet images at 2048x2732.
            ''' </summary>
            Public Class AppStoreScreenShotsSettingsNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' All five phone screenshots share Ordinal 1 and all five tablet screenshots share
                ''' Ordinal 2. The ordinal therefore puts phones before tablets but does not
                ''' separate shots within a group.
                ''' </summary>
                <Ordinal(1)>
                <ID("{51CB47F1-2A69-474B-B223-0BEBD67D9B40}")>
                <Caption("Phone Screen Shot 1 (1242x2208)")>
                <RequiredSize(1242, 2208)>
                <Required(True)>
                <ResourceKey("ScreenShots\PhoneScreenShot01")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property PhoneScreenShot1 As ImageProperty

                ''' <summary>
                ''' The resource key number (PhoneScreenShot02) matches the digit in the property
                ''' name and caption. Keep the three in step when renumbering.
                ''' </summary>
                <Ordinal(1)>
                <ID("{B82EE4A2-ECD1-4281-AC15-0B3BB8D8DFD6}")>
                <Caption("Phone Screen Shot 2 (1242x2208)")>
                <RequiredSize(1242, 2208)>
                <Required(True)>
                <ResourceKey("ScreenShots\PhoneScreenShot02")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property PhoneScreenShot2 As ImageProperty

                <Ordinal(1)>
                <ID("{203112BA-6B13-430C-AA85-A8578114C221}")>
                <Caption("Phone Screen Shot 3 (1242x2208)")>
                <RequiredSize(1242, 2208)>
                <Required(True)>
                <ResourceKey("ScreenShots\PhoneScreenShot03")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property PhoneScreenShot3 As ImageProperty

                <Ordinal(1)>
                <ID("{38718D76-1139-4D9B-9FC7-58699C56DB92}")>
                <Caption("Phone Screen Shot 4 (1242x2208)")>
                <RequiredSize(1242, 2208)>
                <Required(True)>
                <ResourceKey("ScreenShots\PhoneScreenShot04")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property PhoneScreenShot4 As ImageProperty

                <Ordinal(1)>
                <ID("{EED7EF40-65F8-4D2C-92F0-88C178C7E0BA}")>
                <Caption("Phone Screen Shot 5 (1242x2208)")>
                <RequiredSize(1242, 2208)>
                <Required(True)>
                <ResourceKey("ScreenShots\PhoneScreenShot05")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property PhoneScreenShot5 As ImageProperty

                ''' <summary>
                ''' Tablet sizes are portrait, with height 2732 greater than width 2048, and the
                ''' caption repeats that size.
                ''' </summary>
                <Ordinal(2)>
                <ID("{99788D08-3864-441D-8184-7055A6FBF5DF}")>
                <Caption("Tablet Screen Shot 1 (2048x2732)")>
                <RequiredSize(2048, 2732)>
                <Required(True)>
                <ResourceKey("ScreenShots\TabletScreenShot01")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property TabletScreenShot1 As ImageProperty

                <Ordinal(2)>
                <ID("{45D1626F-5F08-42B7-AE98-287197BA078C}")>
                <Caption("Tablet Screen Shot 2 (2048x2732)")>
                <RequiredSize(2048, 2732)>
                <Required(True)>
                <ResourceKey("ScreenShots\TabletScreenShot02")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property TabletScreenShot2 As ImageProperty

                <Ordinal(2)>
                <ID("{9B4B4AFF-EF5A-418F-98C9-FDBEAE03713F}")>
                <Caption("Tablet Screen Shot 3 (2048x2732)")>
                <RequiredSize(2048, 2732)>
                <Required(True)>
                <ResourceKey("ScreenShots\TabletScreenShot03")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property TabletScreenShot3 As ImageProperty

                <Ordinal(2)>
                <ID("{2955F56F-3CDC-4913-802D-2E87F520E5A4}")>
                <Caption("Tablet Screen Shot 4 (2048x2732)")>
                <RequiredSize(2048, 2732)>
                <Required(True)>
                <ResourceKey("ScreenShots\TabletScreenShot04")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property TabletScreenShot4 As ImageProperty

                ''' <summary>
                ''' The last tablet shot. Adding a sixth shot to either group means a new GUID,
                ''' caption, size and resource key, plus the shared ordinal of its group.
                ''' </summary>
                <Ordinal(2)>
                <ID("{AA5236FA-CED0-47FE-BA04-D042BF545BAB}")>
                <Caption("Tablet Screen Shot 5 (2048x2732)")>
                <RequiredSize(2048, 2732)>
                <Required(True)>
                <ResourceKey("ScreenShots\TabletScreenShot05")>
                <ExcludeComponents("IOS~ANDROID")>
                Public Property TabletScreenShot5 As ImageProperty

            End Class

        End Class

        ''' <summary>
        ''' Substitutes settings values into text. It reads from the AppSettings tree passed to its
        ''' constructor rather than holding copies of the values.
        ''' </summary>
        Public Class SettingsHelpers

            ''' <summary>
            ''' Root of the settings tree. Every value ResolveKnownTokens uses is read through it at
            ''' call time, so later changes to the settings show up in later calls.
            ''' </summary>
            Private r As AppSettings

            ''' <summary>
            ''' The root is stored without a check. A Nothing root fails only later, when
            ''' ResolveKnownTokens dereferences it.
            ''' </summary>
            Public Sub New(root As AppSettings)
                r = root
            End Sub

            ''' <summary>
            ''' Replaces only the {{COMPANYNAME}} token and leaves any other {{...}} text unchanged.
            ''' A Nothing source throws on the Replace call.
            ''' </summary>
            Public Function ResolveKnownTokens(source As String) As String

                ' All three candidates are read before Replace runs, even when the token is
                ' absent, so Views.General and AppStoreSettings must be reachable from the root.
                ' The array order (company name, app title, short title) is the order in which
                ' FirstNonEmpty receives them. OrdinalIgnoreCase makes the match case-insensitive,
                ' so "Welcome to {{companyname}}" is replaced too.
                source = source.Replace("{{COMPANYNAME}}",
                                        {r.Views.General.CompanyName.Value,
                                         r.AppStoreSettings.AppTitle.Value,
                                         r.AppStoreSettings.AppShortTitle.Value}.FirstNonEmpty,
                                        StringComparison.OrdinalIgnoreCase)

                ' Replace returns a new string, and the reassignment above is what carries the
                ' result back out.
                Return source

            End Function

        End Class

        Partial Public Class SystemSettingsNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Unlike the other properties in this file, APIURL has a New initializer, so it holds
            ''' a StringProperty as soon as the node is constructed. The others have no initializer
            ''' here.
            ''' </summary>
            <Ordinal(1)>
            <ID("{99186B75-B080-4D1C-B0E0-ED29EA603FDF}")>
            <Caption("API Root URL")>
            <Access(AccessLevel.Protected)>
            Public Property APIURL As New StringProperty

        End Class

    End Class

End Namespace
