' Declares the default values and metadata for button-related view settings. They sit inside a
' nested tree of partial classes, and each level derives from MetaStoreContainer. Every setting is
' an auto-implemented property initialised with New, so each node instance gets its own property
' object holding the default written here. Attributes on each property give an ordinal, an ID
' string, a display caption and an access level. The appearance node holds colours, fonts and a
' corner factor, the button node holds caption strings, and because every class is Partial, other
' declarations may add members to the same nodes.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer


#Region "ViewSettings Node"

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsGeneralNode
            Inherits MetaStoreContainer


            Partial Public Class ViewSettingsGeneralButtonAppearanceNode

                Inherits MetaStoreContainer


                ''' <summary>
                ''' Ordinals in this class run 1 to 18 in declaration order without gaps, and they
                ''' restart at 1 in ViewSettingsGeneralButtonNode, so their scope is the class. The
                ''' colour default is an integer literal converted to DALTETECColor with CType. The
                ''' two trailing constructor arguments are the same empty string and False on every
                ''' colour and font entry in this class.
                ''' </summary>
                <Ordinal(1),
                 ID("{C08DED0B-26BF-49E1-B4A8-573F9C8F1E7B}"),
                 Caption("Primary Button Background Gradient Color 1"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property PrimaryButtonBackgroundGradientColor1 As New ColorProperty(CType(&H388DCE, DALTETECColor), "", False)

                ''' <summary>
                ''' Gradient colour 2 is its own literal, not computed from colour 1, so changing
                ''' one default leaves the other untouched.
                ''' </summary>
                <Ordinal(2),
                 ID("{0E7001B6-4F7D-49B6-9470-461A0D392FB4}"),
                 Caption("Primary Button Background Gradient Color 2"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property PrimaryButtonBackgroundGradientColor2 As New ColorProperty(CType(&H2F7BB7, DALTETECColor), "", False)

                ''' <summary>
                ''' A named colour is used here instead of a hex literal. White is also the default
                ''' for the secondary and caution forecolors and for ButtonCaptionColor, and each of
                ''' those gets its own property instance.
                ''' </summary>
                <Ordinal(3),
                 ID("{53C8D844-AEBA-4177-BB1B-CC28A1B2C0D8}"),
                 Caption("Primary Button Forecolor"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property PrimaryButtonForeColor As New ColorProperty(DALTETECColor.White, "", False)


                ''' <summary>
                ''' The secondary group repeats the primary layout of background 1, background 2 and
                ''' forecolor, at ordinals 4 to 6.
                ''' </summary>
                <Ordinal(4),
                 ID("{F25417F4-33D1-4486-B629-465B2A7D0559}"),
                 Caption("Secondary Button Background Gradient Color 1"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property SecondaryButtonBackgroundGradientColor1 As New ColorProperty(CType(&H6D6D6D, DALTETECColor), "", False)

                ''' <summary>
                ''' Like every colour entry in this class, this one is ReadWriteChange, unlike the
                ''' font and corner entries further down.
                ''' </summary>
                <Ordinal(5),
                 ID("{8B984E5C-F116-40FF-9F6A-8EF2B071EA93}"),
                 Caption("Secondary Button Background Gradient Color 2"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property SecondaryButtonBackgroundGradientColor2 As New ColorProperty(CType(&H3C3C3C, DALTETECColor), "", False)

                <Ordinal(6),
                 ID("{0BAD0654-1AC2-4C14-97C7-C3C5EEB5A14D}"),
                 Caption("Secondary Button Forecolor"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property SecondaryButtonForeColor As New ColorProperty(DALTETECColor.White, "", False)


                ''' <summary>
                ''' The caution group keeps the same three-entry order at ordinals 7 to 9, again
                ''' with two independent gradient literals.
                ''' </summary>
                <Ordinal(7),
                 ID("{2FDE02F4-C658-48DE-8F04-6F9AC666C7FC}"),
                 Caption("Caution Button Background Gradient Color 1"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property CautionButtonBackgroundGradientColor1 As New ColorProperty(CType(&HCE3842, DALTETECColor), "", False)

                <Ordinal(8),
                 ID("{94109763-7901-4750-96F7-B3831EC925C0}"),
                 Caption("Caution Button Background Gradient Color 2"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property CautionButtonBackgroundGradientColor2 As New ColorProperty(CType(&HB72F37, DALTETECColor), "", False)

                <Ordinal(9),
                 ID("{E472D074-EE6D-4F0E-B672-B93AA554E5AB}"),
                 Caption("Caution Button Forecolor"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property CautionButtonForeColor As New ColorProperty(DALTETECColor.White, "", False)

                ''' <summary>
                ''' The border default repeats the literal of PrimaryButtonBackgroundGradientColor1
                ''' rather than referring to that property, so editing the primary gradient default
                ''' does not move the border default.
                ''' </summary>
                <Ordinal(10),
                 ID("{9D8D8E95-53B1-4759-9A13-4F3BC366F7E9}"),
                 Caption("Button Border Color"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property ButtonBorderColor As New ColorProperty(CType(&H388DCE, DALTETECColor), "", False)

                ''' <summary>
                ''' This is the fourth colour entry defaulting to White; the caption colour is
                ''' separate from the three per-group forecolors.
                ''' </summary>
                <Ordinal(11),
                 ID("{C80B3B2C-1E43-4149-841A-6EDF726538AF}"),
                 Caption("Button Caption Color"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property ButtonCaptionColor As New ColorProperty(DALTETECColor.White, "", False)

                ''' <summary>
                ''' This is the only colour entry built through WithAlpha, which applies 0.5 to the
                ''' named Black instead of using a literal or a plain named colour.
                ''' </summary>
                <Ordinal(12),
                 ID("{0AB3D5F7-4928-4B8E-A835-CD19D92F71C3}"),
                 Caption("Button Caption Shadow Color"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property ButtonCaptionShadowColor As New ColorProperty(DALTETECColor.Black.WithAlpha(0.5), "", False)

                ''' <summary>
                ''' This reuses the same literal as the border and primary gradient colour 1, again
                ''' as an independent value.
                ''' </summary>
                <Ordinal(13),
                 ID("{0B8456C6-8F6F-41AC-B028-6A1CD037B8E4}"),
                 Caption("Button Reverse Caption Color"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property ButtonReverseCaptionColor As New ColorProperty(CType(&H388DCE, DALTETECColor), "", False)


                ''' <summary>
                ''' The font group, ordinals 14 to 17, switches to AccessLevel.ReadWriteNoChange and
                ''' takes its defaults from DALTETECFonts members instead of literals.
                ''' </summary>
                <Ordinal(14),
                 ID("{B8A055DF-4AB5-4AD4-9BAE-35605509E07A}"),
                 Caption("Button Font"),
                 Access(AccessLevel.ReadWriteNoChange)>
                Public Property ButtonFont As New FontProperty(DALTETECFonts.ButtonTitle, "", False)

                <Ordinal(15),
                 ID("{90A61A34-B50F-4304-B416-C9A5D8E202C0}"),
                 Caption("Button Font Bold"),
                 Access(AccessLevel.ReadWriteNoChange)>
                Public Property ButtonFontBold As New FontProperty(DALTETECFonts.ButtonTitleBold, "", False)

                ''' <summary>
                ''' The small variants mirror the regular pair, normal first and then bold.
                ''' </summary>
                <Ordinal(16),
                 ID("{59D72454-8E01-4B99-8372-B9F6000C05EF}"),
                 Caption("Button Small Font"),
                 Access(AccessLevel.ReadWriteNoChange)>
                Public Property ButtonSmallFont As New FontProperty(DALTETECFonts.SmallButtonTitle, "", False)

                <Ordinal(17),
                 ID("{35581695-B7DD-4B09-974C-5C576F276F1F}"),
                 Caption("Button Small Font Bold"),
                 Access(AccessLevel.ReadWriteNoChange)>
                Public Property ButtonSmallFontBold As New FontProperty(DALTETECFonts.SmallButtonTitleBold, "", False)

                ''' <summary>
                ''' Unlike every other entry, DoubleProperty receives only the default 0.5, with no
                ''' string or Boolean argument. It shares the ReadWriteNoChange level of the fonts.
                ''' </summary>
                <Ordinal(18),
                 ID("{9CCE7EE3-7EAB-47A0-9791-547EA55E0E58}"),
                 Caption("Corner Radius Factor"),
                 Access(AccessLevel.ReadWriteNoChange)>
                Public Property CornerRadiusFactor As New DoubleProperty(0.5)
            End Class

            Partial Public Class ViewSettingsGeneralButtonNode

                Inherits MetaStoreContainer

                ''' <summary>
                ''' Ordinals restart at 1 for this class. Caption defaults are upper-case literals.
                ''' StringProperty is written with its full namespace and receives Nothing as its
                ''' second argument, where the colour and font entries pass an empty string.
                ''' </summary>
                <Ordinal(1),
                 ID("{434E9F16-79D4-4267-BD3C-B03CB2E70323}"),
                 Caption("Accept Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property AcceptButtonCaption As New SPOT.AppFramework.StringProperty("ACCEPT", Nothing, False)

                <Ordinal(2),
                 ID("{7784388E-18A3-40C7-AA03-A12887D4F55C}"),
                 Caption("Back Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property BackButtonCaption As New SPOT.AppFramework.StringProperty("BACK", Nothing, False)

                <Ordinal(3),
                 ID("{816F6351-F671-44D8-ACC1-F340E3942531}"),
                 Caption("Cancel Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property CancelButtonCaption As New SPOT.AppFramework.StringProperty("CANCEL", Nothing, False)

                ''' <summary>
                ''' The entries run alphabetically by property name (Accept, Back, Cancel, Clear,
                ''' Close and onward), and the ordinals follow that order. A caption inserted in the
                ''' middle while keeping that order would shift every later ordinal.
                ''' </summary>
                <Ordinal(4),
                 ID("{1D3B7D14-A395-4725-A098-DB50923089B2}"),
                 Caption("Clear Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property ClearButtonCaption As New SPOT.AppFramework.StringProperty("CLEAR", Nothing, False)

                <Ordinal(5),
                 ID("{B97D3BE5-F684-4E91-8E81-9C0944DA1EBB}"),
                 Caption("Close Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property CloseButtonCaption As New SPOT.AppFramework.StringProperty("CLOSE", Nothing, False)

                <Ordinal(6),
                 ID("{A3A78AFD-8C67-4957-815E-74ECECF44C9E}"),
                 Caption("Done Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property DoneButtonCaption As New SPOT.AppFramework.StringProperty("DONE", Nothing, False)

                <Ordinal(7),
                 ID("{4496A885-09F1-4EFC-A3C7-729AE60553EA}"),
                 Caption("Next Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property NextButtonCaption As New SPOT.AppFramework.StringProperty("NEXT", Nothing, False)

                <Ordinal(8),
                 ID("{D126B999-C2E9-4522-BF87-EC329289774E}"),
                 Caption("No Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property NoButtonCaption As New SPOT.AppFramework.StringProperty("NO", Nothing, False)

                ''' <summary>
                ''' Each caption default is a separate literal; no caption is derived from another
                ''' or from its property name at run time.
                ''' </summary>
                <Ordinal(9),
                 ID("{4BCA39A9-EAA9-4FB6-AF23-042383E3787D}"),
                 Caption("OK Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property OKButtonCaption As New SPOT.AppFramework.StringProperty("OK", Nothing, False)

                <Ordinal(10),
                 ID("{B9F35A6B-F2C9-4A55-9C0A-DACFC716B81E}"),
                 Caption("Retry Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property RetryButtonCaption As New SPOT.AppFramework.StringProperty("RETRY", Nothing, False)

                <Ordinal(11),
                 ID("{B58621BB-0253-4852-9DD9-DBFC11E430E4}"),
                 Caption("Save Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property SaveButtonCaption As New SPOT.AppFramework.StringProperty("SAVE", Nothing, False)

                <Ordinal(12),
                 ID("{3D71166A-67B4-4DA6-B969-75587EE9AC5D}"),
                 Caption("Send Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property SendButtonCaption As New SPOT.AppFramework.StringProperty("SEND", Nothing, False)

                ''' <summary>
                ''' This last entry takes ordinal 13, and all thirteen caption entries in this class
                ''' use ReadWriteChange.
                ''' </summary>
                <Ordinal(13),
                 ID("{AFFC1E3E-E68C-4C6F-AA39-1B39B3EFD881}"),
                 Caption("Submit Button Caption"),
                 Access(AccessLevel.ReadWriteChange)>
                Public Property SubmitButtonCaption As New SPOT.AppFramework.StringProperty("SUBMIT", Nothing, False)

            End Class
        End Class
    End Class

#End Region

End Class
End Namespace
