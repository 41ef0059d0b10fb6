Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer


#Region "Public Nested Classes"

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsGeneralNode
            Inherits MetaStoreContainer

#Region "Properties"

            ''' <summary>
            ''' Ordinal values in this class run from 15 to 54, one per property, with no gap or
            ''' repeat. Each ID is a distinct GUID. Keep both unique when adding a setting.
            ''' </summary>
            <Ordinal(15), ID("{406B3113-5DDC-4F0A-A136-EDCB44AF63B7}"), Caption("Main Title Font Bold"), Access(AccessLevel.Developer)>
            Public Property MainTitleFontBold As FontProperty
            ''' <summary>
            ''' MainSubtitleFont takes ordinal 16, right after the bold title font. From here the
            ''' six fonts alternate between plain and bold for each text role. All of them are
            ''' FontProperty settings at Developer access.
            ''' </summary>
            <Ordinal(16), ID("{B6727E3B-A76E-4004-BA97-E8C0AB945F76}"), Caption("Main Subtitle Font"), Access(AccessLevel.Developer)>
            Public Property MainSubtitleFont As FontProperty
            ''' <summary>
            ''' The bold subtitle font is its own FontProperty, with its own ordinal and ID, rather
            ''' than a flag on the plain subtitle font. Changing one of the pair leaves the other as
            ''' it was.
            ''' </summary>
            <Ordinal(17), ID("{CAFBDDC7-4F0D-497B-92BF-20D3A0D59842}"), Caption("Main Subtitle Font Bold"), Access(AccessLevel.Developer)>
            Public Property MainSubtitleFontBold As FontProperty
            ''' <summary>
            ''' The menu fonts start at ordinal 18 and repeat the plain-then-bold pattern of the
            ''' main fonts, with the same type and the same Developer access.
            ''' </summary>
            <Ordinal(18), ID("{8864926D-AE3C-41CD-994E-DBB92261EDF5}"), Caption("Menu Title Font"), Access(AccessLevel.Developer)>
            Public Property MenuTitleFont As FontProperty
            ''' <summary>
            ''' MenuTitleFontBold sits at ordinal 19, between the plain menu title font and the menu
            ''' subtitle font, which keeps the fonts in one unbroken run from 15 to 20.
            ''' </summary>
            <Ordinal(19), ID("{80834D14-EAC4-49FD-9E7D-11CE32C98B2D}"), Caption("Menu Title Font Bold"), Access(AccessLevel.Developer)>
            Public Property MenuTitleFontBold As FontProperty
            ''' <summary>
            ''' MenuSubtitleFont at ordinal 20 ends the fonts, and no bold partner follows it in
            ''' this class. The next ordinal, 21, opens the User-level colour settings.
            ''' </summary>
            <Ordinal(20), ID("{BE031B4E-5F9A-44D9-99C1-A353E11AB4E0}"), Caption("Menu Subtitle Font"), Access(AccessLevel.Developer)>
            Public Property MenuSubtitleFont As FontProperty

            ''' <summary>
            ''' The two gradient colours are separate settings, and nothing in this class ties one
            ''' to the other. The same holds for the overlay pair below.
            ''' </summary>
            <Ordinal(21), ID("{BCE03508-5E46-4598-BA8D-1162357A208A}"), Caption("Navigation Bar Background Gradient Color 1"), Access(AccessLevel.User)>
            Public Property NavigationBarBackgroundGradientColor1 As ColorProperty
            ''' <summary>
            ''' The caption differs from Color 1 only by its final digit. Keep that digit in step
            ''' with the property name so the two colours stay apart when shown by caption.
            ''' </summary>
            <Ordinal(22), ID("{0AC52279-5EE8-45C1-92A3-5801C08EBBC4}"), Caption("Navigation Bar Background Gradient Color 2"), Access(AccessLevel.User)>
            Public Property NavigationBarBackgroundGradientColor2 As ColorProperty
            ''' <summary>
            ''' The caption spells "Forecolor" while the property is NavigationBarForeColor.
            ''' Captions are free text and need not match the member name, so renaming one does not
            ''' rename the other.
            ''' </summary>
            <Ordinal(23), ID("{9DDFC01A-0B41-42A7-8EF2-6D4902254A77}"), Caption("Navigation Bar Forecolor"), Access(AccessLevel.User)>
            Public Property NavigationBarForeColor As ColorProperty

            ''' <summary>
            ''' Every ImageProperty in this class carries Tag("DPI"). No colour, font, string or
            ''' boolean setting does.
            ''' </summary>
            <Ordinal(24), ID("{4DA8ECF4-469F-4227-9E3D-08EBF7B80F7E}"), Caption("Back Button Icon"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property BackButtonIcon As ImageProperty
            ''' <summary>
            ''' ForwardButtonIcon pairs with BackButtonIcon at ordinals 24 and 25. Both are
            ''' User-level images with the DPI tag.
            ''' </summary>
            <Ordinal(25), ID("{749B5794-1356-4BF5-950A-890BDB195C3A}"), Caption("Forward Button Icon"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property ForwardButtonIcon As ImageProperty
            ''' <summary>
            ''' The expand and collapse icons take the next pair of ordinals, 26 and 27. Each is a
            ''' separate image setting with its own ID.
            ''' </summary>
            <Ordinal(26), ID("{A989137A-2A8A-4B1C-A248-924083ECD9EF}"), Caption("Expand Button Icon"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property ExpandButtonIcon As ImageProperty
            ''' <summary>
            ''' CollapseButtonIcon has the same type, tag and access as its expand partner, so the
            ''' two differ only by ordinal, ID and caption.
            ''' </summary>
            <Ordinal(27), ID("{0CC3C2C6-E923-49A3-B24B-F75728FCBC58}"), Caption("Collapse Button Icon"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property CollapseButtonIcon As ImageProperty
            ''' <summary>
            ''' MenuIcon at ordinal 28 is an image setting. It is separate from the menu fonts at 18
            ''' to 20.
            ''' </summary>
            <Ordinal(28), ID("{7D6D6E8D-873E-45AD-A8DC-736F167E63ED}"), Caption("Menu Icon"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property MenuIcon As ImageProperty
            ''' <summary>
            ''' EditIcon and DoneIcon, at ordinals 29 and 30, are two separate images with nothing
            ''' in this class that links them.
            ''' </summary>
            <Ordinal(29), ID("{7531935C-B6A4-46B2-A6C4-7D93BCBD424F}"), Caption("Edit Icon"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property EditIcon As ImageProperty
            ''' <summary>
            ''' DoneIcon ends the run of seven User-level icons that started at ordinal 24.
            ''' </summary>
            <Ordinal(30), ID("{86897427-0E8D-4489-B1D4-CBE7F766934A}"), Caption("Done Icon"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property DoneIcon As ImageProperty

            ''' <summary>
            ''' The overlay gradient colours are User-level, but the two overlay images after them
            ''' are Developer-level.
            ''' </summary>
            <Ordinal(31), ID("{0D313840-D0DF-4992-A38A-AF694B8FF9CD}"), Caption("Overlay Background Gradient Color 1"), Access(AccessLevel.User)>
            Public Property OverlayBackgroundGradientColor1 As ColorProperty
            ''' <summary>
            ''' Overlay Color 2 follows Color 1 at ordinal 32 and, like it, is User-level. It is the
            ''' last colour setting in this class.
            ''' </summary>
            <Ordinal(32), ID("{58A15A2E-AFA9-41AC-97BD-D57CF43F4124}"), Caption("Overlay Background Gradient Color 2"), Access(AccessLevel.User)>
            Public Property OverlayBackgroundGradientColor2 As ColorProperty
            ''' <summary>
            ''' OverlayArrowImage keeps the DPI tag but is the first image here at Developer access.
            ''' </summary>
            <Ordinal(33), ID("{B4817676-7AD3-458E-A231-1A9969313056}"), Caption("Overlay Arrow Image"), Tag("DPI"), Access(AccessLevel.Developer)>
            Public Property OverlayArrowImage As ImageProperty
            ''' <summary>
            ''' OverlayBorderImage at ordinal 34 is the second and last Developer-level image.
            ''' </summary>
            <Ordinal(34), ID("{344CD5C1-00F2-4B12-AF5F-6A42D90C72B5}"), Caption("Overlay Border Image"), Tag("DPI"), Access(AccessLevel.Developer)>
            Public Property OverlayBorderImage As ImageProperty

            ''' <summary>
            ''' MapPin goes back to User access after the two overlay images but still carries the
            ''' DPI tag. It is the last ImageProperty in the class.
            ''' </summary>
            <Ordinal(35), ID("{0F0D82BB-74A8-421D-BCCF-6353CDA00D76}"), Caption("Map Pin"), Tag("DPI"), Access(AccessLevel.User)>
            Public Property MapPin As ImageProperty
            ''' <summary>
            ''' This StringProperty is Developer-level, like the fonts.
            ''' </summary>
            <Ordinal(36), ID("{DCEEC6D8-D84A-41DE-8F33-BAC774A01126}"), Caption("Empty String"), Access(AccessLevel.Developer)>
            Public Property EmptyString As StringProperty

            ''' <summary>
            ''' The three boolean switches are User-level.
            ''' </summary>
            <Ordinal(37), ID("{AA6766AE-9CCD-4BA7-852E-A7F2905CE698}"), Caption("Disable Address Validation"), Access(AccessLevel.User)>
            Public Property DisableAddressValidation As BooleanProperty
            ''' <summary>
            ''' Phone-number validation has its own switch, separate from address validation. Each
            ''' of the two can be turned off without the other.
            ''' </summary>
            <Ordinal(38), ID("{17C4C1F1-35CE-461F-B3D3-103B19143A35}"), Caption("Disable Mobile Phone Number Validation"), Access(AccessLevel.User)>
            Public Property DisableMobilePhoneNumberValidation As BooleanProperty
            ''' <summary>
            ''' At ordinal 39, this switch is the last leaf setting. Ordinal 40 begins the child
            ''' nodes.
            ''' </summary>
            <Ordinal(39), ID("{42D4DD41-AFFD-42F4-A7D0-8AF332FDA971}"), Caption("Allow Switching From Counter To Route"), Access(AccessLevel.User)>
            Public Property AllowSwitchingFromCounterToRoute As BooleanProperty

            ''' <summary>
            ''' From here on, every property is a child node of a nested node type. None of them
            ''' carries an Access attribute, unlike the leaf settings above.
            ''' </summary>
            <Ordinal(40), ID("{2810EF11-512D-4C42-AFCE-2DCEC1396E27}"), Caption("Button Appearance")>
            Public Property ButtonAppearance As ViewSettingsGeneralButtonAppearanceNode
            ''' <summary>
            ''' Buttons uses ViewSettingsGeneralButtonNode, which is a different type from the node
            ''' behind ButtonAppearance, so the two are separate child nodes.
            ''' </summary>
            <Ordinal(41), ID("{0884222E-2C30-48FC-B15D-154DD0927CA5}"), Caption("Buttons")>
            Public Property Buttons As ViewSettingsGeneralButtonNode
            ''' <summary>
            ''' LabelAppearance at ordinal 42 is a child node of its own type, like the other
            ''' appearance groups that follow.
            ''' </summary>
            <Ordinal(42), ID("{61275B6B-0326-4C8D-B17A-6AAD74F4B118}"), Caption("Label Appearance")>
            Public Property LabelAppearance As ViewSettingsGeneralLabelAppearanceNode
            ''' <summary>
            ''' InputFieldAppearance at ordinal 43 is kept apart from the InputFields node at 45.
            ''' </summary>
            <Ordinal(43), ID("{742F9553-1348-4EFC-B7C3-6DBB3402ED98}"), Caption("Input Field Appearance")>
            Public Property InputFieldAppearance As ViewSettingsGeneralInputFieldAppearanceNode
            ''' <summary>
            ''' The caption capitalises "DropDown", while the property and type names use
            ''' DropDownList.
            ''' </summary>
            <Ordinal(44), ID("{9BA038C2-5740-41DC-BD58-877CE4FF0E34}"), Caption("DropDown List Appearance")>
            Public Property DropDownListAppearance As ViewSettingsGeneralDropDownListAppearanceNode
            ''' <summary>
            ''' InputFields at ordinal 45 comes after the drop-down list node, so it is not next to
            ''' its appearance node at 43.
            ''' </summary>
            <Ordinal(45), ID("{6C214700-8285-40CF-B6AD-A65B9BBB4221}"), Caption("Input Fields")>
            Public Property InputFields As ViewSettingsGeneralInputFieldNode
            ''' <summary>
            ''' TabAppearance at ordinal 46 starts a run of three appearance nodes that ends with
            ''' the calendar node at 48.
            ''' </summary>
            <Ordinal(46), ID("{C247703E-6DBC-4ADC-B370-B23215D63854}"), Caption("Tab Appearance")>
            Public Property TabAppearance As ViewSettingsGeneralTabAppearanceNode
            ''' <summary>
            ''' TableAppearance at ordinal 47 is its own child node of its own type.
            ''' </summary>
            <Ordinal(47), ID("{59895EE9-CB16-4E97-AD2B-E01FA05FDEB9}"), Caption("Table Appearance")>
            Public Property TableAppearance As ViewSettingsGeneralTableAppearanceNode
            ''' <summary>
            ''' CalendarAppearance at ordinal 48 ends that run. The list nodes follow it.
            ''' </summary>
            <Ordinal(48), ID("{389CD98A-1F78-4AB0-98E0-4808FA3DF43B}"), Caption("Calendar Appearance")>
            Public Property CalendarAppearance As ViewSettingsGeneralCalendarAppearanceNode
            ''' <summary>
            ''' TypeLists at ordinal 49 uses a singular type name, ViewSettingsGeneralTypeListNode,
            ''' while the property name is plural.
            ''' </summary>
            <Ordinal(49), ID("{58AE70DC-4B19-45C3-B65E-73D8417D4E43}"), Caption("Type Lists")>
            Public Property TypeLists As ViewSettingsGeneralTypeListNode
            ''' <summary>
            ''' WaitMessages at ordinal 50 keeps the same singular-type, plural-property naming
            ''' pattern.
            ''' </summary>
            <Ordinal(50), ID("{BCE10058-E538-4346-AF1B-771FF587D81E}"), Caption("Wait Messages")>
            Public Property WaitMessages As ViewSettingsGeneralWaitMessageNode
            ''' <summary>
            ''' The caption contains a slash, "Alerts/Errors", while the property name AlertsErrors
            ''' drops it.
            ''' </summary>
            <Ordinal(51), ID("{0B3C4220-9200-4277-9E1C-B1709FB80776}"), Caption("Alerts/Errors")>
            Public Property AlertsErrors As ViewSettingsGeneralAlertErrorNode
            ''' <summary>
            ''' AlertAppearance is a separate node from AlertsErrors, with its own type and ordinal.
            ''' </summary>
            <Ordinal(52), ID("{9C3AE6D8-B741-472F-9BC3-FDB21F4540ED}"), Caption("Alert Appearance")>
            Public Property AlertAppearance As ViewSettingsGeneralAlertAppearanceNode
            ''' <summary>
            ''' ValidationErrors at ordinal 53 is a child node and has no Access attribute, unlike
            ''' the validation switches at 37 and 38.
            ''' </summary>
            <Ordinal(53), ID("{E3C75425-2785-4EE7-B48A-2CFFDAA8B02F}"), Caption("Validation Errors")>
            Public Property ValidationErrors As ViewSettingsGeneralValidationErrorNode
            ''' <summary>
            ''' The property name StateList is singular, while the caption "State Lists" is plural.
            ''' Ordinal 54 is the highest in this class, so the next setting added here would take
            ''' 55.
            ''' </summary>
            <Ordinal(54), ID("{6D018641-6AD4-482D-86ED-FC4B4240817F}"), Caption("State Lists")>
            Public Property StateList As ViewSettingsGeneralStateListNode

#End Region

#Region "Nested Classes"

            Partial Public Class ViewSettingsGeneralButtonAppearanceNode
                Inherits MetaStoreContainer

#Region "Fields"

#End Region

            End Class

#End Region

        End Class

    End Class

#End Region

End Class
End Namespace
