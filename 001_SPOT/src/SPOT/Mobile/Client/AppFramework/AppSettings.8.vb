' Defines default settings for a nested tree of settings containers, each a MetaStoreContainer:
' list-item styling for drop-down lists, plus hint texts and an icon for input fields. Each
' setting is a typed property object created with its default value. It is tagged with an ordinal,
' an ID, a caption and an access level. The drop-down list appearance node's constructor then
' calls SetValueAsEmpty at the Default level on all seven of its properties. The input field
' node's properties get no such call in this code and keep just their initializer values.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsGeneralNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsGeneralDropDownListAppearanceNode
                Inherits MetaStoreContainer


#Region "Default Content"
                ''' <summary>
                ''' Visual Basic runs the property initializers below before this constructor body.
                ''' So every property object already exists when SetValueAsEmpty is called on it,
                ''' and the With block never touches Nothing as long as each property keeps its
                ''' initializer.
                ''' </summary>
                Public Sub New()
                    With Me
                        ' All seven calls pass the same arguments, ValueLevel.Default and two
                        ' empty strings. A property added to this node gets this treatment only if
                        ' a matching line is added here.
                        .ListItemIconColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                        .ListItemTitleFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                        .ListItemTitleColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                        .ListItemTextFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                        .ListItemTextColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                        .ListItemHintFont.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                        .ListItemHintColor.SetValueAsEmpty(ValueLevel.Default, String.Empty, String.Empty)
                    End With
                End Sub
#End Region

                ''' <summary>
                ''' In this node the color properties use AccessLevel.Reader while the font
                ''' properties use AccessLevel.Public. Ordinals 1 to 7 follow the same order as the
                ''' constructor calls above.
                ''' </summary>
                <Ordinal(1), ID("{A839C2BA-E1C3-46FE-95C7-1137C2C55CA2}"), Caption("List Item Icon Color"), Access(AccessLevel.Reader)>
                Public Property ListItemIconColor As ColorProperty = New ColorProperty(DALTETECColor.DarkGray, "", False)

                <Ordinal(2), ID("{3D824B55-B636-45DC-8C1D-C623ABCE908D}"), Caption("List Item Title Font"), Access(AccessLevel.Public)>
                Public Property ListItemTitleFont As FontProperty = New FontProperty(DALTETECFonts.TableEntryTitleSemibold, "", False)

                <Ordinal(3), ID("{804C58C9-8F2F-460F-80BC-9000B9DD795B}"), Caption("List Item Title Color"), Access(AccessLevel.Reader)>
                Public Property ListItemTitleColor As ColorProperty = New ColorProperty(DALTETECColor.DarkBlue, "", False)

                <Ordinal(4), ID("{8CF02AE4-7591-4572-81AA-0956B977846D}"), Caption("List Item Text Font"), Access(AccessLevel.Public)>
                Public Property ListItemTextFont As FontProperty = New FontProperty(DALTETECFonts.TableEntryText, "", False)

                <Ordinal(5), ID("{FE784716-9F30-4DB3-9841-9F5BE01B8785}"), Caption("List Item Text Color"), Access(AccessLevel.Reader)>
                Public Property ListItemTextColor As ColorProperty = New ColorProperty(DALTETECColor.DarkGray, "", False)

                <Ordinal(6), ID("{1DCA1C0E-AB08-4C74-81AC-437CD90CEDB6}"), Caption("List Item Hint Font"), Access(AccessLevel.Public)>
                Public Property ListItemHintFont As FontProperty = New FontProperty(DALTETECFonts.TableEntryTextLight, "", False)

                ''' <summary>
                ''' Unlike the other two colors, this default is a raw integer cast to DALTETECColor
                ''' rather than a named member, so its value is not readable from a name here.
                ''' </summary>
                <Ordinal(7), ID("{C8DDA09E-2DE3-4721-996A-EDD2C6744491}"), Caption("List Item Hint Color"), Access(AccessLevel.Reader)>
                Public Property ListItemHintColor As ColorProperty = New ColorProperty(CType(11711154, DALTETECColor), "", False)

            End Class

            Partial Public Class ViewSettingsGeneralInputFieldNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' The hint string properties pass Nothing as the second constructor argument,
                ''' where the color and font properties in the node above pass an empty string.
                ''' </summary>
                <Ordinal(1), ID("{C5650A51-3868-4F9B-BD78-69CE02C6AF93}"), Caption("First Name Input Field Hint"), Access(AccessLevel.Reader)>
                Public Property FirstNameInputFieldHint As StringProperty = New StringProperty("First Name", Nothing, False)

                <Ordinal(2), ID("{DC32A380-9AA9-4ECA-9953-F91E7A049E8C}"), Caption("Last Name Input Field Hint"), Access(AccessLevel.Reader)>
                Public Property LastNameInputFieldHint As StringProperty = New StringProperty("Last Name", Nothing, False)

                <Ordinal(4), ID("{EECDB750-BB11-4E37-965F-C851E0B24B29}"), Caption("Birthday Input Field Hint"), Access(AccessLevel.Reader)>
                Public Property BirthdayInputFieldHint As StringProperty = New StringProperty("Birthday (Optional)", Nothing, False)

                ''' <summary>
                ''' This is the only setting in this code with a Tag attribute. Its default image is
                ''' given as a backslash-separated name followed by two zero numeric arguments.
                ''' </summary>
                <Ordinal(5), ID("{687048F5-953F-4391-9CB8-32D328C4C83C}"), Caption("Name Input Field Icon"), Tag("DPI"), Access(AccessLevel.Reader)>
                Public Property NameInputFieldIcon As ImageProperty = New ImageProperty("Profile\Contact", 0, 0)

                <Ordinal(6), ID("{A4F61E9A-7993-48FE-9C4C-09AA38B92730}"), Caption("Primary Address Input Field Hint"), Access(AccessLevel.Reader)>
                Public Property PrimaryAddressInputFieldHint As StringProperty = New StringProperty("Primary Address", Nothing, False)

                <Ordinal(7), ID("{04C0D888-DFEB-4527-9669-9FB18D5541C1}"), Caption("Delivery Address Input Field Hint"), Access(AccessLevel.Reader)>
                Public Property DeliveryAddressInputFieldHint As StringProperty = New StringProperty("Delivery Address", Nothing, False)

                <Ordinal(8), ID("{B0E8B1E2-8E9C-4BCA-96A8-3F21318DE289}"), Caption("Billing Address Input Field Hint"), Access(AccessLevel.Reader)>
                Public Property BillingAddressInputFieldHint As StringProperty = New StringProperty("Billing Address", Nothing, False)

                ''' <summary>
                ''' Ordinals in this node rise in declaration order and end at 9 with this entry.
                ''' </summary>
                <Ordinal(9), ID("{7F4913F0-4CA7-4231-B812-E5D05A6576E6}"), Caption("Address Line 1 Input Field Hint"), Access(AccessLevel.Reader)>
                Public Property Address1InputFieldHint As StringProperty = New StringProperty("Address Line 1", Nothing, False)

            End Class

        End Class

    End Class

End Class
End Namespace
