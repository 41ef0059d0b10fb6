' Declares part of a nested settings tree, AppSettings containing ViewSettingsNode containing
' ViewSettingsWelcomeNode, each a partial class deriving from MetaStoreContainer, and adds to the
' innermost node a run of auto-implemented properties typed as ColorProperty, StringProperty,
' BooleanProperty, IntegerProperty and ImageProperty. Every property carries the same attribute
' set: an Ordinal number, a GUID-formatted ID, a readable Caption and an Access level, and image
' properties also carry Tag("DPI"). The file holds no logic; its content is attribute metadata,
' which .NET exposes through reflection. Within this file ordinals rise by one per property, from
' 16 to 25 and then from 30 to 61, and no two properties share an ordinal or an ID.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsWelcomeNode
            Inherits MetaStoreContainer


            ''' <summary>
            ''' The three colour properties at ordinals 16 to 18 are the only members in this file
            ''' marked AccessLevel.AppStoreReadWrite; every other property here is
            ''' AccessLevel.NoAccess.
            ''' </summary>
            <Ordinal(16)>
            <ID("{0AD23CC2-ACAA-4C74-A381-5428CC51103B}")>
            <Caption("Facebook Login Button Gradient Color 1")>
            <Access(AccessLevel.AppStoreReadWrite)>
            Public Property FacebookLoginButtonGradientColor1 As ColorProperty

            ''' <summary>
            ''' Gradient colours 1 and 2 sit at consecutive ordinals 16 and 17. Each ID is a fixed
            ''' GUID string set apart from the property name, so renaming the property or editing
            ''' its caption leaves the ID attribute unchanged.
            ''' </summary>
            <Ordinal(17)>
            <ID("{F2EC21C7-E608-4990-8A55-2451AEF7C18E}")>
            <Caption("Facebook Login Button Gradient Color 2")>
            <Access(AccessLevel.AppStoreReadWrite)>
            Public Property FacebookLoginButtonGradientColor2 As ColorProperty

            ''' <summary>
            ''' ForeColor shares the AppStoreReadWrite level of the two gradient colours, so all
            ''' three colour settings for this button form one block at ordinals 16 to 18.
            ''' </summary>
            <Ordinal(18)>
            <ID("{A92873B6-B919-4080-A251-8238F7696A9C}")>
            <Caption("Facebook Login Button Forecolor")>
            <Access(AccessLevel.AppStoreReadWrite)>
            Public Property FacebookLoginButtonForeColor As ColorProperty

            ''' <summary>
            ''' From here on every Access value is NoAccess. The Facebook popup texts come as title
            ''' and message pairs at adjacent ordinals: 19 and 20, 22 and 23, 24 and 25.
            ''' </summary>
            <Ordinal(19)>
            <ID("{FE798270-4ACF-46AC-9B73-880690424FA3}")>
            <Caption("Facebook Connection Error Popup Title")>
            <Access(AccessLevel.NoAccess)>
            Public Property FacebookConnectionErrorPopupTitle As StringProperty

            <Ordinal(20)>
            <ID("{1B569D4F-48AA-4CFC-9885-C68D4E73152B}")>
            <Caption("Facebook Connection Error Message")>
            <Access(AccessLevel.NoAccess)>
            Public Property FacebookConnectionErrorMessage As StringProperty

            ''' <summary>
            ''' The profile connection error message has no title property of its own in this file,
            ''' so it sits alone at ordinal 21, between the first and second title/message pairs.
            ''' </summary>
            <Ordinal(21)>
            <ID("{D4D462CF-3BA4-487E-A5C3-0082D938E2FB}")>
            <Caption("Facebook Profile Connection Error Message")>
            <Access(AccessLevel.NoAccess)>
            Public Property FacebookProfileConnectionErrorMessage As StringProperty

            <Ordinal(22)>
            <ID("{12275721-3FD3-4E7C-AA48-341F16EAFBF1}")>
            <Caption("Facebook We Found You Popup Title")>
            <Access(AccessLevel.NoAccess)>
            Public Property FacebookWeFoundYouPopupTitle As StringProperty

            ''' <summary>
            ''' Message at ordinal 23 follows its popup title at 22, matching the title-then-message
            ''' order used by the other pairs.
            ''' </summary>
            <Ordinal(23)>
            <ID("{D8F451D2-4C29-48FD-B3C0-4E74012F6878}")>
            <Caption("Facebook We Found You Message")>
            <Access(AccessLevel.NoAccess)>
            Public Property FacebookWeFoundYouMessage As StringProperty

            <Ordinal(24)>
            <ID("{83BF658F-7A8F-4406-894D-2F9D545C741E}")>
            <Caption("Facebook Login Successful Popup Title")>
            <Access(AccessLevel.NoAccess)>
            Public Property FacebookLoginSuccessfulPopupTitle As StringProperty

            ''' <summary>
            ''' Ordinal 25 is the last in the first run of this file's numbering; the next property
            ''' declared below starts at 30.
            ''' </summary>
            <Ordinal(25)>
            <ID("{58786028-EB63-4A3F-8ABC-59FB5E6E955E}")>
            <Caption("Facebook Login Successful Message")>
            <Access(AccessLevel.NoAccess)>
            Public Property FacebookLoginSuccessfulMessage As StringProperty


            ''' <summary>
            ''' Ordinals jump from 25 to 30 here. A property added to this node must take an ordinal
            ''' and ID that no existing property uses, since none of the shown values repeat.
            ''' </summary>
            <Ordinal(30)>
            <ID("{A1F37226-015B-4FF3-B6FE-CD8D076B4204}")>
            <Caption("Email Login Button Caption")>
            <Access(AccessLevel.NoAccess)>
            Public Property EmailLoginButtonCaption As StringProperty

            ''' <summary>
            ''' Plain and Bold text variants recur for the email, phone, home store and rotation
            ''' texts, and each Bold variant always takes the ordinal directly after its plain
            ''' counterpart, for example 30 and 31 here.
            ''' </summary>
            <Ordinal(31)>
            <ID("{BD3952C2-48E8-4113-9107-F67DD6549332}")>
            <Caption("Email Login Button Caption Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property EmailLoginButtonCaptionBold As StringProperty

            <Ordinal(32)>
            <ID("{0C4B94F3-5BAE-4AEF-90E8-50B8BF65EA20}")>
            <Caption("Email Signup Link Text")>
            <Access(AccessLevel.NoAccess)>
            Public Property EmailSignupLinkText As StringProperty

            ''' <summary>
            ''' The email signup link pair takes ordinals 32 and 33, repeating the plain-then-Bold
            ''' order of the login button caption pair above it.
            ''' </summary>
            <Ordinal(33)>
            <ID("{405ED7CA-377A-4E94-AFEE-1413C05B54CF}")>
            <Caption("Email Signup Link Text Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property EmailSignupLinkTextBold As StringProperty

            ''' <summary>
            ''' The email signup popup uses the same title-then-message layout as the Facebook
            ''' popups, at ordinals 34 and 35.
            ''' </summary>
            <Ordinal(34)>
            <ID("{9FA756CD-F3C4-4F5F-BB95-A3DBCDA1CCF6}")>
            <Caption("Email Signup Popup Title")>
            <Access(AccessLevel.NoAccess)>
            Public Property EmailSignupPopupTitle As StringProperty

            <Ordinal(35)>
            <ID("{06EFCD71-2A38-4C16-A010-5E507F3C0196}")>
            <Caption("Email Signup Message")>
            <Access(AccessLevel.NoAccess)>
            Public Property EmailSignupMessage As StringProperty

            ''' <summary>
            ''' PhoneSigninButtonHidden is one of only two BooleanProperty members in this file, the
            ''' other being ApplyTintToRotationImages; it comes just before the phone caption pair
            ''' at 37 and 38.
            ''' </summary>
            <Ordinal(36)>
            <ID("{469D2374-5706-4D63-949A-B9E1ADFD56DC}")>
            <Caption("Phone Signin Button Hidden")>
            <Access(AccessLevel.NoAccess)>
            Public Property PhoneSigninButtonHidden As BooleanProperty

            <Ordinal(37)>
            <ID("{5CC0754A-1847-4577-A024-C7D7D6E40BBA}")>
            <Caption("Phone Signin Button Caption")>
            <Access(AccessLevel.NoAccess)>
            Public Property PhoneSigninButtonCaption As StringProperty

            <Ordinal(38)>
            <ID("{48CCA506-FF94-47F8-9F49-D72F8DD4BA72}")>
            <Caption("Phone Signin Button Caption Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property PhoneSigninButtonCaptionBold As StringProperty

            ''' <summary>
            ''' The home store change link follows the same plain-then-Bold pattern, at ordinals 39
            ''' and 40.
            ''' </summary>
            <Ordinal(39)>
            <ID("{7323654E-377D-438D-A4AD-413D30057986}")>
            <Caption("Home Store Change Link Text")>
            <Access(AccessLevel.NoAccess)>
            Public Property HomeStoreChangeLinkText As StringProperty

            <Ordinal(40)>
            <ID("{DE24197B-567D-4E2D-920E-66173E6EABD3}")>
            <Caption("Home Store Change Link Text Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property HomeStoreChangeLinkTextBold As StringProperty

            <Ordinal(41)>
            <ID("{E8A9E2D9-293F-4072-A98C-07ADF0381A70}")>
            <Caption("Welcome Message 1")>
            <Access(AccessLevel.NoAccess)>
            Public Property WelcomeMessage1 As StringProperty

            ''' <summary>
            ''' The two welcome messages are separate string properties at ordinals 41 and 42, each
            ''' with its own ID, not entries in one collection.
            ''' </summary>
            <Ordinal(42)>
            <ID("{A7430CE1-12F4-4E3D-A0CE-4191198C675B}")>
            <Caption("Welcome Message 2")>
            <Access(AccessLevel.NoAccess)>
            Public Property WelcomeMessage2 As StringProperty

            ' Rotation
            <Ordinal(43)>
            <ID("{A607B4F4-AFF3-4495-94D7-1885186AE9F6}")>
            <Caption("Rotation Image Count")>
            <Access(AccessLevel.NoAccess)>
            Public Property RotationImageCount As IntegerProperty

            ''' <summary>
            ''' RotationImageCount at ordinal 43 is the only IntegerProperty in this file; with this
            ''' tint flag at 44 it forms the header of the rotation block ahead of the numbered
            ''' rotation groups.
            ''' </summary>
            <Ordinal(44)>
            <ID("{7964CAD1-BF3C-4D79-AA9D-5571102CC79C}")>
            <Caption("Apply Tint to Rotation Images")>
            <Access(AccessLevel.NoAccess)>
            Public Property ApplyTintToRotationImages As BooleanProperty

            ' Rotation 1
            <Ordinal(45)>
            <ID("{57474B7F-3370-48A9-A6ED-FB65A3EF65D7}")>
            <Caption("Rotation 1 Image")>
            <Tag("DPI")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation1Image As ImageProperty

            ''' <summary>
            ''' The rotation groups follow ordinal order: group 1 spans 45 to 48 with Image,
            ''' Caption, CaptionBold and BackgroundImage, while groups 2 and 3 add a Subtext between
            ''' CaptionBold and BackgroundImage and so span five ordinals each, 49 to 53 and 54 to
            ''' 58.
            ''' </summary>
            <Ordinal(46)>
            <ID("{1084ECEC-E737-4B74-A6D5-1C8A790C8347}")>
            <Caption("Rotation 1 Caption")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation1Caption As StringProperty

            <Ordinal(47)>
            <ID("{A26AEC3C-2EF7-496C-951A-069737E7EE0C}")>
            <Caption("Rotation 1 Caption Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation1CaptionBold As StringProperty

            ''' <summary>
            ''' Every ImageProperty in this file, foreground and background alike, carries
            ''' Tag("DPI"); the string, colour, boolean and integer properties carry no Tag
            ''' attribute.
            ''' </summary>
            <Ordinal(48)>
            <ID("{F2EEB0CC-A9CD-4A69-A879-6D5902073B73}")>
            <Caption("Rotation 1 BackgroundImage")>
            <Tag("DPI")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation1BackgroundImage As ImageProperty

            ' Rotation 2
            <Ordinal(49)>
            <ID("{1A398F45-72C6-4BA9-B8A1-79731316E598}")>
            <Caption("Rotation 2 Image")>
            <Tag("DPI")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation2Image As ImageProperty

            ''' <summary>
            ''' Group 2 starts at ordinal 49, directly after group 1's BackgroundImage at 48, so the
            ''' numbering runs through all rotation groups without repeats.
            ''' </summary>
            <Ordinal(50)>
            <ID("{4CAD2D85-61DD-4C55-AA17-FC95ABCF7DF8}")>
            <Caption("Rotation 2 Caption")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation2Caption As StringProperty

            <Ordinal(51)>
            <ID("{C08E0F52-3CB5-40B7-841A-3A1ED7C41BAB}")>
            <Caption("Rotation 2 Caption Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation2CaptionBold As StringProperty

            ''' <summary>
            ''' Subtext appears only in rotation groups 2 and 3 in this file, at ordinals 52 and 57.
            ''' </summary>
            <Ordinal(52)>
            <ID("{E43AD1C1-8E32-41A3-8506-BCCED9FC9960}")>
            <Caption("Rotation 2 Subtext")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation2Subtext As StringProperty

            <Ordinal(53)>
            <ID("{C68A4DBC-5749-4060-ACFC-62DB2C5F4F0C}")>
            <Caption("Rotation 2 BackgroundImage")>
            <Tag("DPI")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation2BackgroundImage As ImageProperty

            ' Rotation 3
            <Ordinal(54)>
            <ID("{11F0DF2D-5F80-4257-BD3A-56B8DA51830E}")>
            <Caption("Rotation 3 Image")>
            <Tag("DPI")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation3Image As ImageProperty

            <Ordinal(55)>
            <ID("{E1D9456D-0732-4415-8B91-26BCE9E3DE47}")>
            <Caption("Rotation 3 Caption")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation3Caption As StringProperty

            <Ordinal(56)>
            <ID("{5D3D21CC-AB76-49E0-AC06-B0EDE9E7188A}")>
            <Caption("Rotation 3 Caption Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation3CaptionBold As StringProperty

            <Ordinal(57)>
            <ID("{2B8D46F8-7E73-4761-B4A1-B473FC299942}")>
            <Caption("Rotation 3 Subtext")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation3Subtext As StringProperty

            ''' <summary>
            ''' Group 3's BackgroundImage at 58 ends that group; group 4 then begins at 59.
            ''' </summary>
            <Ordinal(58)>
            <ID("{EA8AC2C4-97FD-4E8F-B07B-44018F707215}")>
            <Caption("Rotation 3 BackgroundImage")>
            <Tag("DPI")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation3BackgroundImage As ImageProperty

            ' Rotation 4
            <Ordinal(59)>
            <ID("{6596853A-416D-4A22-90BB-688DB6A07C11}")>
            <Caption("Rotation 4 Image")>
            <Tag("DPI")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation4Image As ImageProperty

            ''' <summary>
            ''' Rotation 4 in this file holds Image, Caption and CaptionBold at ordinals 59 to 61,
            ''' with no Subtext or BackgroundImage declared here.
            ''' </summary>
            <Ordinal(60)>
            <ID("{10C4D5B0-93BC-48FF-85A8-0F8A1CA91044}")>
            <Caption("Rotation 4 Caption")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation4Caption As StringProperty

            ''' <summary>
            ''' CaptionBold at ordinal 61 is the highest ordinal declared in this file.
            ''' </summary>
            <Ordinal(61)>
            <ID("{7E7F582D-7617-409A-89AD-E569992C738E}")>
            <Caption("Rotation 4 Caption Bold")>
            <Access(AccessLevel.NoAccess)>
            Public Property Rotation4CaptionBold As StringProperty

        End Class
    End Class

End Class
End Namespace
