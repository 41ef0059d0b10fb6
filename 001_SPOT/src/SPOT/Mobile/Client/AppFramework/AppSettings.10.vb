' Declares a nested hierarchy of settings containers, each inheriting MetaStoreContainer, and
' fills in two of the general view nodes with their entries. The input field node keeps its
' thirteen entries in private backing fields behind plain get/set properties, while the tab
' appearance node uses auto-implemented properties whose initializers supply default values. Every
' property carries the same attribute set of Ordinal, an ID string, Caption and Access. Every
' ImageProperty entry, and only those, also carries Tag("DPI"). The table appearance node is
' declared here with no members.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework

    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsGeneralNode
                Inherits MetaStoreContainer

                Partial Public Class ViewSettingsGeneralInputFieldNode
                    Inherits MetaStoreContainer

                    ''' <summary>
                    ''' These backing fields have no initializer, so each holds Nothing until a
                    ''' setter or constructor assigns it and the getter returns Nothing until then.
                    ''' The tab appearance node below differs: its properties start with default
                    ''' values.
                    ''' </summary>
                    Private _CameraIcon As ImageProperty
                    Private _RemoveIcon As ImageProperty
                    Private _BinIcon As ImageProperty
                    ''' <summary>
                    ''' From TouchID onward the fields come in pairs, a StringProperty hint followed
                    ''' by an ImageProperty icon, and the ordinals follow the same pairing (53/54,
                    ''' 55/56, 57/58, 59/60, 61/62).
                    ''' </summary>
                    Private _TouchIDHint As StringProperty
                    Private _TouchIDIcon As ImageProperty
                    Private _FaceIDHint As StringProperty
                    Private _FaceIDIcon As ImageProperty
                    Private _RouteServiceHint As StringProperty
                    Private _RouteServiceIcon As ImageProperty
                    Private _SearchHint As StringProperty
                    Private _SearchIcon As ImageProperty
                    Private _SelectHint As StringProperty
                    Private _SelectIcon As ImageProperty

                    ''' <summary>
                    ''' Ordinals 50 to 52 belong to the three unpaired icons (camera, remove, bin)
                    ''' that lead this node. The setter stores whatever reference it is given, with
                    ''' no validation or change notification, so assigning Nothing simply clears the
                    ''' entry.
                    ''' </summary>
                    <Ordinal(50), ID("{FB410694-6EA1-4F3D-8133-A717CCDF6EDB}"), Caption("Camera Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property CameraIcon As ImageProperty
                        Get
                            Return _CameraIcon
                        End Get
                        Set(value As ImageProperty)
                            _CameraIcon = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Same shape as CameraIcon: ordinal 51, DPI-tagged, with a setter that
                    ''' replaces the stored ImageProperty reference outright.
                    ''' </summary>
                    <Ordinal(51), ID("{25F33E8F-386F-4CBE-AFC6-4F309E0EF58A}"), Caption("Remove Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property RemoveIcon As ImageProperty
                        Get
                            Return _RemoveIcon
                        End Get
                        Set(value As ImageProperty)
                            _RemoveIcon = value
                        End Set
                    End Property

                    <Ordinal(52), ID("{452CD219-9A74-491F-9BEB-2DDDD79D3D28}"), Caption("Bin Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property BinIcon As ImageProperty
                        Get
                            Return _BinIcon
                        End Get
                        Set(value As ImageProperty)
                            _BinIcon = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Hint entries are StringProperty values and carry no Tag("DPI"), unlike every
                    ''' icon entry in this node.
                    ''' </summary>
                    <Ordinal(53), ID("{71E6F169-06C7-4E2D-B700-3FBF313FC6A4}"), Caption("Touch ID Hint"), Access(AccessLevel.Normal)>
                    Public Property TouchIDHint As StringProperty
                        Get
                            Return _TouchIDHint
                        End Get
                        Set(value As StringProperty)
                            _TouchIDHint = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' The icon half of the TouchID pair takes the next ordinal, 54, so the hint
                    ''' and its icon stay adjacent in ordinal order.
                    ''' </summary>
                    <Ordinal(54), ID("{CA29A6D1-41B5-4040-9ED0-443A0452C852}"), Caption("Touch ID Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property TouchIDIcon As ImageProperty
                        Get
                            Return _TouchIDIcon
                        End Get
                        Set(value As ImageProperty)
                            _TouchIDIcon = value
                        End Set
                    End Property

                    <Ordinal(55), ID("{7AA8BA47-CEAA-4897-A2D3-22ACCF03DAA0}"), Caption("Face ID Hint"), Access(AccessLevel.Normal)>
                    Public Property FaceIDHint As StringProperty
                        Get
                            Return _FaceIDHint
                        End Get
                        Set(value As StringProperty)
                            _FaceIDHint = value
                        End Set
                    End Property

                    <Ordinal(56), ID("{BB116738-3D6F-4858-8CE5-6EDEE18FC17D}"), Caption("Face ID Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property FaceIDIcon As ImageProperty
                        Get
                            Return _FaceIDIcon
                        End Get
                        Set(value As ImageProperty)
                            _FaceIDIcon = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' RouteService follows the same hint/icon pattern as TouchID and FaceID, at
                    ''' ordinals 57 and 58.
                    ''' </summary>
                    <Ordinal(57), ID("{82918A31-34F6-4D55-9914-98295CC77024}"), Caption("Route Service Hint"), Access(AccessLevel.Normal)>
                    Public Property RouteServiceHint As StringProperty
                        Get
                            Return _RouteServiceHint
                        End Get
                        Set(value As StringProperty)
                            _RouteServiceHint = value
                        End Set
                    End Property

                    <Ordinal(58), ID("{421DE793-8C1F-49D0-88D6-A7C8DD254D5F}"), Caption("Route Service Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property RouteServiceIcon As ImageProperty
                        Get
                            Return _RouteServiceIcon
                        End Get
                        Set(value As ImageProperty)
                            _RouteServiceIcon = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' The search pair occupies ordinals 59 and 60, leaving only the select pair
                    ''' after it.
                    ''' </summary>
                    <Ordinal(59), ID("{8A1F8130-050C-4D5C-870C-BCDC37D398D7}"), Caption("Search Hint"), Access(AccessLevel.Normal)>
                    Public Property SearchHint As StringProperty
                        Get
                            Return _SearchHint
                        End Get
                        Set(value As StringProperty)
                            _SearchHint = value
                        End Set
                    End Property

                    <Ordinal(60), ID("{B6CC0257-896A-48BC-A965-C06FC0F8CC60}"), Caption("Search Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property SearchIcon As ImageProperty
                        Get
                            Return _SearchIcon
                        End Get
                        Set(value As ImageProperty)
                            _SearchIcon = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' The select pair closes the node at ordinals 61 and 62, so the range used
                    ''' here runs contiguously from 50 to 62 with no gaps.
                    ''' </summary>
                    <Ordinal(61), ID("{DA7002C9-FC94-4D7F-A3CD-01B025ED0283}"), Caption("Select Hint"), Access(AccessLevel.Normal)>
                    Public Property SelectHint As StringProperty
                        Get
                            Return _SelectHint
                        End Get
                        Set(value As StringProperty)
                            _SelectHint = value
                        End Set
                    End Property

                    <Ordinal(62), ID("{FE1784D9-2569-4831-B3A3-E3CD7C022E20}"), Caption("Select Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property SelectIcon As ImageProperty
                        Get
                            Return _SelectIcon
                        End Get
                        Set(value As ImageProperty)
                            _SelectIcon = value
                        End Set
                    End Property

                End Class

                ''' <summary>
                ''' Defaults here come from property initializers, which run when an instance is
                ''' constructed, so a new node holds these values rather than Nothing. Each entry is
                ''' still a settable auto-property, so a default can be replaced afterwards by
                ''' assigning a new object.
                ''' </summary>
                Public Class ViewSettingsGeneralTabAppearanceNode
                    Inherits MetaStoreContainer

                    ''' <summary>
                    ''' Ordinals here start again at 1 and run to 13, independent of the 50 to 62
                    ''' range in the input field node. This default is a raw hex literal converted
                    ''' with CType rather than a named DALTETECColor member. It therefore depends on
                    ''' DALTETECColor accepting that integer value as given.
                    ''' </summary>
                    <Ordinal(1), ID("{BC0E03EC-D2B1-497B-9656-18AAF4ABD78C}"), Caption("Tab Entry Standard Background Color"), Access(AccessLevel.Normal)>
                    Public Property TabEntryStandardBackgroundColor As ColorProperty = New ColorProperty(CType(&HE0E0E0, DALTETECColor), "", False)

                    ''' <summary>
                    ''' Color defaults mix named DALTETECColor members (DarkBlue, White) with raw
                    ''' hex literals converted through CType. Every ColorProperty and FontProperty
                    ''' in this node passes "" and False as its two trailing arguments.
                    ''' </summary>
                    <Ordinal(2), ID("{8D85A3F4-3E3A-4C48-BD24-9B92F39E3A4B}"), Caption("Tab Entry Standard Foreground Color"), Access(AccessLevel.Normal)>
                    Public Property TabEntryStandardForegroundColor As ColorProperty = New ColorProperty(DALTETECColor.DarkBlue, "", False)

                    ''' <summary>
                    ''' The selected background uses a different hex literal from the standard
                    ''' background at ordinal 1, and it is converted the same way, so it relies on
                    ''' the same DALTETECColor conversion.
                    ''' </summary>
                    <Ordinal(3), ID("{CDAC810E-269E-4808-B611-CBA5CE33FA77}"), Caption("Tab Entry Selected Background Color"), Access(AccessLevel.Normal)>
                    Public Property TabEntrySelectedBackgroundColor As ColorProperty = New ColorProperty(CType(&H60AA, DALTETECColor), "", False)

                    <Ordinal(4), ID("{83DB9241-7A2D-4C2C-81A6-953AFFCBC5F3}"), Caption("Tab Entry Selected Foreground Color"), Access(AccessLevel.Normal)>
                    Public Property TabEntrySelectedForegroundColor As ColorProperty = New ColorProperty(DALTETECColor.White, "", False)

                    ''' <summary>
                    ''' This DoubleProperty is the only non-color, non-font, non-image entry in the
                    ''' node. It is constructed from the single value 0.25, with no "" or False
                    ''' arguments.
                    ''' </summary>
                    <Ordinal(5), ID("{05C2423D-56BB-4D7D-B90A-91005087491E}"), Caption("Tab Entry Highlighted Alpha"), Access(AccessLevel.Normal)>
                    Public Property TabEntryHighlightedAlpha As DoubleProperty = New DoubleProperty(0.25)

                    ''' <summary>
                    ''' Image defaults are given as a backslash-separated name under "General"
                    ''' followed by two zero arguments. The back and forward icons differ only in
                    ''' that name.
                    ''' </summary>
                    <Ordinal(6), ID("{908C74A9-D65D-44A3-BDF4-43082C05C058}"), Caption("Tab Back Button Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property TabBackButtonIcon As ImageProperty = New ImageProperty("General\BackButton", 0, 0)

                    ''' <summary>
                    ''' This entry mirrors TabBackButtonIcon at ordinal 7. Both icons are
                    ''' DPI-tagged, and both take the same two trailing zero arguments.
                    ''' </summary>
                    <Ordinal(7), ID("{A77715D3-A2E5-4D16-A164-CA26B600AABF}"), Caption("Tab Forward Button Icon"), Tag("DPI"), Access(AccessLevel.Normal)>
                    Public Property TabForwardButtonIcon As ImageProperty = New ImageProperty("General\ForwardButton", 0, 0)

                    ''' <summary>
                    ''' The property name mentions only the back button, but the caption reads
                    ''' Back/Forward. This entry and the active one at ordinal 9 are therefore the
                    ''' only button colors in this node, and no forward-specific color property
                    ''' exists.
                    ''' </summary>
                    <Ordinal(8), ID("{11C02F42-ED6C-4373-94C2-83972A8BAE72}"), Caption("Tab Back/Forward Button Inactive Color"), Access(AccessLevel.Normal)>
                    Public Property TabBackButtonInactiveColor As ColorProperty = New ColorProperty(CType(&HB2B2B2, DALTETECColor), "", False)

                    ''' <summary>
                    ''' The active counterpart of ordinal 8 also converts a raw hex literal through
                    ''' CType, so it carries the same dependence on DALTETECColor accepting the
                    ''' integer.
                    ''' </summary>
                    <Ordinal(9), ID("{9EA1159D-9BC0-494A-9762-C22782CAEA3F}"), Caption("Tab Back/Forward Button Active Color"), Access(AccessLevel.Normal)>
                    Public Property TabBackButtonActiveColor As ColorProperty = New ColorProperty(CType(&H260AA, DALTETECColor), "", False)

                    ''' <summary>
                    ''' The four tab fonts are the only entries in this node with
                    ''' AccessLevel.Hidden, while every other entry uses AccessLevel.Normal. They
                    ''' also differ only in the DALTETECFonts member passed to FontProperty: FieldText,
                    ''' FieldTextLight, FieldTextSemibold and FieldTextBold.
                    ''' </summary>
                    <Ordinal(10), ID("{EC8C6C57-9656-443B-BCAD-1BA19250E9DF}"), Caption("Tab Entry Font"), Access(AccessLevel.Hidden)>
                    Public Property TabEntryFont As FontProperty = New FontProperty(DALTETECFonts.FieldText, "", False)

                    ''' <summary>
                    ''' The light variant takes ordinal 11, directly after the regular font. Like
                    ''' the other three fonts, it keeps the Hidden access level and the "" and False
                    ''' arguments.
                    ''' </summary>
                    <Ordinal(11), ID("{A55F801F-C7B6-4B08-A201-68FF93A2C82F}"), Caption("Tab Entry Font Light"), Access(AccessLevel.Hidden)>
                    Public Property TabEntryFontLight As FontProperty = New FontProperty(DALTETECFonts.FieldTextLight, "", False)

                    ''' <summary>
                    ''' Across ordinals 10 to 13 the font weights run in the order regular, light,
                    ''' semibold, bold. The semibold entry sits third in that sequence.
                    ''' </summary>
                    <Ordinal(12), ID("{122C5D13-F2F5-4571-9226-357B9C70C36D}"), Caption("Tab Entry Font Semibold"), Access(AccessLevel.Hidden)>
                    Public Property TabEntryFontSemibold As FontProperty = New FontProperty(DALTETECFonts.FieldTextSemibold, "", False)

                    ''' <summary>
                    ''' The bold font ends the node at ordinal 13, which closes the contiguous 1 to
                    ''' 13 sequence used by this class.
                    ''' </summary>
                    <Ordinal(13), ID("{A3A255E5-B705-49BD-A794-49E0F0E74DA8}"), Caption("Tab Entry Font Bold"), Access(AccessLevel.Hidden)>
                    Public Property TabEntryFontBold As FontProperty = New FontProperty(DALTETECFonts.FieldTextBold, "", False)

                End Class

                Partial Public Class ViewSettingsGeneralTableAppearanceNode
                    Inherits MetaStoreContainer

                End Class

            End Class

        End Class

    End Class

End Namespace
