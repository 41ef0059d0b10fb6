' Declares attribute-described settings for a help view and a kiosk view, nested inside
' AppSettings and ViewSettingsNode. Each setting is a typed property object (BooleanProperty,
' StringProperty or ImageProperty) carrying an ID string, an ordinal, a display caption and an
' access level. Image settings also carry a "DPI" tag. All four classes derive from
' MetaStoreContainer and contain no code of their own, so any loading or display of these settings
' comes from that base type. Help settings get no value here, while kiosk settings start with
' fixed English texts.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsHelpNode
                Inherits MetaStoreContainer

                'Email Support
                <IDAttribute("{3DF6C7F4-7C8B-4CE3-914D-1E81F956CA5C}"), OrdinalAttribute(8), CaptionAttribute("Store Email Icon"), TagAttribute("DPI"), Access(AccessLevel.Configuration)>
                Public Property StoreEmailIcon As ImageProperty
                ''' <summary>
                ''' The FAQs settings form a group of four (enabled flag, caption, icon, URL), and
                ''' the Website group below repeats the same pattern; ordinals rise by one across
                ''' the groups.
                ''' </summary>
                <IDAttribute("{268E08E0-9704-43EC-85B9-E1AD75751A68}"), OrdinalAttribute(9), CaptionAttribute("FAQs Enabled"), Access(AccessLevel.Configuration)>
                Public Property FAQsEnable As BooleanProperty
                <IDAttribute("{1D18876B-126B-49F0-A213-27C3A8FDACF1}"), OrdinalAttribute(10), CaptionAttribute("FAQs Caption"), Access(AccessLevel.Configuration)>
                Public Property FAQsCaption As StringProperty
                ''' <summary>
                ''' Like every ImageProperty in this file, the icon carries TagAttribute("DPI"),
                ''' which no text or boolean setting has.
                ''' </summary>
                <IDAttribute("{7BA88D6D-87F1-4849-A1C9-74E508E7AB4E}"), OrdinalAttribute(11), CaptionAttribute("FAQs Icon"), TagAttribute("DPI"), Access(AccessLevel.Configuration)>
                Public Property FAQsIcon As ImageProperty
                <IDAttribute("{D669C78F-D3FE-46D8-BD11-57C9484969D9}"), OrdinalAttribute(12), CaptionAttribute("FAQs URL"), Access(AccessLevel.Configuration)>
                Public Property FAQsURL As StringProperty
                ''' <summary>
                ''' The Website group's ordinals (13 to 16) continue directly after the FAQs group's
                ''' (9 to 12).
                ''' </summary>
                <IDAttribute("{BF09F0E7-4E6A-4377-AE04-9BE50B998877}"), OrdinalAttribute(13), CaptionAttribute("Website Enabled"), Access(AccessLevel.Configuration)>
                Public Property WebsiteEnable As BooleanProperty
                <IDAttribute("{B53B012E-506A-4A8F-8E88-97934885825A}"), OrdinalAttribute(14), CaptionAttribute("Website Caption"), Access(AccessLevel.Configuration)>
                Public Property WebsiteCaption As StringProperty
                <IDAttribute("{0B1788C1-C176-4661-837C-2301DDEA828F}"), OrdinalAttribute(15), CaptionAttribute("Website Icon"), TagAttribute("DPI"), Access(AccessLevel.Configuration)>
                Public Property WebsiteIcon As ImageProperty
                <IDAttribute("{0492C20D-D3AF-4AA2-8E0A-D11A653F12B2}"), OrdinalAttribute(16), CaptionAttribute("Website URL"), Access(AccessLevel.Configuration)>
                Public Property WebsiteURL As StringProperty
                ''' <summary>
                ''' The Feedback group has an enabled flag, a caption and an icon but, unlike FAQs
                ''' and Website, no URL setting.
                ''' </summary>
                <IDAttribute("{F37164C3-E05B-4583-BB3D-F2F8C34BB273}"), OrdinalAttribute(17), CaptionAttribute("Feedback Enabled"), Access(AccessLevel.Configuration)>
                Public Property FeedbackEnable As BooleanProperty
                <IDAttribute("{0E500B75-929F-4391-B8C5-5BDF0ECD0395}"), OrdinalAttribute(18), CaptionAttribute("Feedback Caption"), Access(AccessLevel.Configuration)>
                Public Property FeedbackCaption As StringProperty
                <IDAttribute("{2FAEC84F-EEE1-4451-81F8-FA0ED4340EB0}"), OrdinalAttribute(19), CaptionAttribute("Feedback Icon"), TagAttribute("DPI"), Access(AccessLevel.Configuration)>
                Public Property FeedbackIcon As ImageProperty
                '' About
                <IDAttribute("{FD241075-783F-4352-A2FE-47861180932F}"), OrdinalAttribute(20), CaptionAttribute("About Caption"), Access(AccessLevel.Customization)>
                Public Property AboutCaption As StringProperty
                ''' <summary>
                ''' The About settings use AccessLevel.Customization, while every other setting in
                ''' this file uses AccessLevel.Configuration.
                ''' </summary>
                <IDAttribute("{F833E0A0-92E7-4A3E-B289-7250253484FB}"), OrdinalAttribute(21), CaptionAttribute("About Icon"), TagAttribute("DPI"), Access(AccessLevel.Customization)>
                Public Property AboutIcon As ImageProperty
                ''' <summary>
                ''' These three caption settings hold label texts only; the product name, release
                ''' date and customer key they label are not stored in this class.
                ''' </summary>
                <IDAttribute("{C0329FFE-9B3C-4A9B-A03F-81E272448B17}"), OrdinalAttribute(22), CaptionAttribute("About Product Name Caption"), Access(AccessLevel.Customization)>
                Public Property AboutProductNameCaption As StringProperty
                <IDAttribute("{720371E4-6498-4C32-B6D0-A49E5461F6EF}"), OrdinalAttribute(23), CaptionAttribute("About Released Date Caption"), Access(AccessLevel.Customization)>
                Public Property AboutReleasedDateCaption As StringProperty
                <IDAttribute("{23A0652C-293D-487D-82AD-4D68215069D1}"), OrdinalAttribute(24), CaptionAttribute("About Customer Key Caption"), Access(AccessLevel.Customization)>
                Public Property AboutCustomerKeyCaption As StringProperty
            End Class

            ''' <summary>
            ''' Unlike the enclosing classes, this class is not declared Partial, and its ordinals
            ''' run from 1 to 9.
            ''' </summary>
            Public Class ViewSettingsKioskNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Each kiosk property is created with a new StringProperty whose first argument is
                ''' the default English text; every kiosk property passes Nothing and False as the
                ''' other two arguments.
                ''' </summary>
                <OrdinalAttribute(1), IDAttribute("{312CD2F1-4C98-4A0C-99E8-07E5D8B7ADDD}"), CaptionAttribute("View Title"), Access(AccessLevel.Configuration)>
                Public Property ViewTitle As StringProperty = New StringProperty("Kiosk", Nothing, False)
                ''' <summary>
                ''' The default text is a literal, so changing the wording means editing this
                ''' initializer or overriding the stored value.
                ''' </summary>
                <OrdinalAttribute(2), IDAttribute("{DEDDBD9A-BCF4-4589-9450-FDD0B6860085}"), CaptionAttribute("Barcode Caption"), Access(AccessLevel.Configuration)>
                Public Property BarcodeCaption As StringProperty = New StringProperty("Scan barcode at 24x7 Kiosk.", Nothing, False)
                <OrdinalAttribute(3), IDAttribute("{0D152BAD-3597-4DF0-BC1E-9D632C6778E5}"), CaptionAttribute("No Orders Available Caption"), Access(AccessLevel.Configuration)>
                Public Property NoOrdersAvailableCaption As StringProperty = New StringProperty("You Have No Orders Available For Kiosk Pickup", Nothing, False)
                ''' <summary>
                ''' The default text holds a {0} composite-format slot, so any String.Format call on
                ''' it needs at least one argument, and a replacement text that drops the slot loses
                ''' that value.
                ''' </summary>
                <OrdinalAttribute(4), IDAttribute("{2211748E-1882-4FD1-AB98-B7EE029AB8C3}"), CaptionAttribute("Orders Available Caption"), Access(AccessLevel.Configuration)>
                Public Property OrdersAvailableCaption As StringProperty = New StringProperty("Available For Kiosk Pickup at {0}:", Nothing, False)
                ''' <summary>
                ''' Order and Orders are kept as separate singular and plural settings rather than
                ''' one word with a suffix, so each can be translated on its own.
                ''' </summary>
                <OrdinalAttribute(5), IDAttribute("{2CFA2640-F58A-4910-AC36-7AD1ED09FB63}"), CaptionAttribute("Order Caption"), Access(AccessLevel.Configuration)>
                Public Property OrderCaption As StringProperty = New StringProperty("Order", Nothing, False)
                <OrdinalAttribute(6), IDAttribute("{1780A22E-0B99-49EA-A10E-FB8C8BB304BA}"), CaptionAttribute("Orders Caption"), Access(AccessLevel.Configuration)>
                Public Property OrdersCaption As StringProperty = New StringProperty("Orders", Nothing, False)
                ''' <summary>
                ''' Piece and Pieces follow the same singular and plural pairing as the order
                ''' captions above.
                ''' </summary>
                <OrdinalAttribute(7), IDAttribute("{CE8C083E-74B0-4FDB-84C0-A6AE245D3E7F}"), CaptionAttribute("Piece Caption"), Access(AccessLevel.Configuration)>
                Public Property PieceCaption As StringProperty = New StringProperty("Piece", Nothing, False)
                <OrdinalAttribute(8), IDAttribute("{E68B98AD-FF14-4A95-88E4-14FE02EA81C9}"), CaptionAttribute("Pieces Caption"), Access(AccessLevel.Configuration)>
                Public Property PiecesCaption As StringProperty = New StringProperty("Pieces", Nothing, False)
                ''' <summary>
                ''' The default value is the single word "Due"; as with the other kiosk texts, no
                ''' format slot is included.
                ''' </summary>
                <OrdinalAttribute(9), IDAttribute("{608210DE-A10A-44C3-AC7B-E7CB6710EE36}"), CaptionAttribute("Due Caption"), Access(AccessLevel.Configuration)>
                Public Property DueCaption As StringProperty = New StringProperty("Due", Nothing, False)

            End Class

        End Class

    End Class

End Namespace
