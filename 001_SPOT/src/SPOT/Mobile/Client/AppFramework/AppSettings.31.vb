' Declares part of the welcome-view settings: entries for rotation slides 4 to 6 and two
' local-authentication switches. Each entry is a typed property (string, image or boolean) whose
' attributes give its order, identifier, caption and access level. The nested classes follow the
' path AppSettings, ViewSettingsNode, ViewSettingsWelcomeNode, and each inherits
' MetaStoreContainer. Because the classes are partial, several declarations can add entries to the
' same node, and the ordinals here continue from 62 up to 75.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer
        Partial Public Class ViewSettingsWelcomeNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Ordinals here run from 62 to 75 with no gaps, one per property in declaration order.
            ''' The ID attribute and the trailing comment hold the same GUID, so changing one means
            ''' changing the other.
            ''' </summary>
            <Ordinal(62)>
            <ID("{AC70B319-04AC-4749-80B9-EB304B0DE5FE}")>
            <Caption("Rotation 4 Subtext")>
            <Access(AccessLevel.Public)>
            Public Property Rotation4Subtext As StringProperty   '(ID: AC70B319-04AC-4749-80B9-EB304B0DE5FE)

            ''' <summary>
            ''' Only the image entries carry the DPI tag, and every ImageProperty in this node has
            ''' it.
            ''' </summary>
            <Ordinal(63)>
            <ID("{CCFF56DC-F623-44F2-9126-1E711A9CEF95}")>
            <Caption("Rotation 4 BackgroundImage")>
            <Tag("DPI")>
            <Access(AccessLevel.Public)>
            Public Property Rotation4BackgroundImage As ImageProperty   '(ID: CCFF56DC-F623-44F2-9126-1E711A9CEF95)

            ''' <summary>
            ''' Rotations 5 and 6 each hold five entries in the same order: Image, Caption, Caption
            ''' Bold, Subtext and BackgroundImage. So matching entries are five ordinals apart, for
            ''' example Rotation5Image at 64 and Rotation6Image at 69.
            ''' </summary>
            <Ordinal(64)>
            <ID("{B875F69F-306A-45B1-9A05-80844333F032}")>
            <Caption("Rotation 5 Image")>
            <Tag("DPI")>
            <Access(AccessLevel.Public)>
            Public Property Rotation5Image As ImageProperty   '(ID: B875F69F-306A-45B1-9A05-80844333F032)

            <Ordinal(65)>
            <ID("{B661EBDD-94A2-4B34-8A75-000CA4BAB91B}")>
            <Caption("Rotation 5 Caption")>
            <Access(AccessLevel.Public)>
            Public Property Rotation5Caption As StringProperty   '(ID: B661EBDD-94A2-4B34-8A75-000CA4BAB91B)

            ''' <summary>
            ''' Despite the word Bold in its name, this entry is a StringProperty, not a
            ''' BooleanProperty.
            ''' </summary>
            <Ordinal(66)>
            <ID("{C63CA246-0EA4-4D98-B9FA-3E67BAC70A8E}")>
            <Caption("Rotation 5 Caption Bold")>
            <Access(AccessLevel.Public)>
            Public Property Rotation5CaptionBold As StringProperty   '(ID: C63CA246-0EA4-4D98-B9FA-3E67BAC70A8E)

            <Ordinal(67)>
            <ID("{961402FC-01F7-45CC-A09E-6ADA970634A6}")>
            <Caption("Rotation 5 Subtext")>
            <Access(AccessLevel.Public)>
            Public Property Rotation5Subtext As StringProperty   '(ID: 961402FC-01F7-45CC-A09E-6ADA970634A6)

            <Ordinal(68)>
            <ID("{A2B2BAF3-51E5-4161-809D-EFB9AB5FEC38}")>
            <Caption("Rotation 5 BackgroundImage")>
            <Tag("DPI")>
            <Access(AccessLevel.Public)>
            Public Property Rotation5BackgroundImage As ImageProperty   '(ID: A2B2BAF3-51E5-4161-809D-EFB9AB5FEC38)

            <Ordinal(69)>
            <ID("{0DB2A267-1394-4172-8421-ED37B0A71A16}")>
            <Caption("Rotation 6 Image")>
            <Tag("DPI")>
            <Access(AccessLevel.Public)>
            Public Property Rotation6Image As ImageProperty   '(ID: 0DB2A267-1394-4172-8421-ED37B0A71A16)

            ''' <summary>
            ''' Every entry in this node carries AccessLevel.Public.
            ''' </summary>
            <Ordinal(70)>
            <ID("{8FF23324-8013-465D-B3F0-878BAC7FE818}")>
            <Caption("Rotation 6 Caption")>
            <Access(AccessLevel.Public)>
            Public Property Rotation6Caption As StringProperty   '(ID: 8FF23324-8013-465D-B3F0-878BAC7FE818)

            <Ordinal(71)>
            <ID("{9ABE3E83-2CC8-46B4-A062-8816DA5F9264}")>
            <Caption("Rotation 6 Caption Bold")>
            <Access(AccessLevel.Public)>
            Public Property Rotation6CaptionBold As StringProperty   '(ID: 9ABE3E83-2CC8-46B4-A062-8816DA5F9264)

            <Ordinal(72)>
            <ID("{84A6F3F9-473F-4C0C-8DDA-47B3BCB802C0}")>
            <Caption("Rotation 6 Subtext")>
            <Access(AccessLevel.Public)>
            Public Property Rotation6Subtext As StringProperty   '(ID: 84A6F3F9-473F-4C0C-8DDA-47B3BCB802C0)

            <Ordinal(73)>
            <ID("{0B9CC7C6-688A-4909-B1B5-98C5D3B81AAE}")>
            <Caption("Rotation 6 BackgroundImage")>
            <Tag("DPI")>
            <Access(AccessLevel.Public)>
            Public Property Rotation6BackgroundImage As ImageProperty   '(ID: 0B9CC7C6-688A-4909-B1B5-98C5D3B81AAE)

            ''' <summary>
            ''' The two local-authentication switches are the only BooleanProperty entries here, and
            ''' they take ordinals 74 and 75 after the last rotation entry.
            ''' </summary>
            <Ordinal(74)>
            <ID("{785D6953-3CFD-4A47-BBF1-8959881377B0}")>
            <Caption("Local Authentication Button Hidden")>
            <Access(AccessLevel.Public)>
            Public Property LocalAuthenticationButtonHidden As BooleanProperty   '(ID: 785D6953-3CFD-4A47-BBF1-8959881377B0)

            <Ordinal(75)>
            <ID("{56B1CF0F-34F8-4C98-92CD-E5B97446C11D}")>
            <Caption("Local Authentication Auto Startup")>
            <Access(AccessLevel.Public)>
            Public Property LocalAuthenticationAutoStartup As BooleanProperty   '(ID: 56B1CF0F-34F8-4C98-92CD-E5B97446C11D)
        End Class
    End Class

End Class
End Namespace
