' Defines default appearance settings for tables and calendars as a tree of nested
' MetaStoreContainer nodes, where AppSettings holds ViewSettingsNode, which holds
' ViewSettingsGeneralNode, which holds the table and calendar appearance nodes. Each setting is a
' property whose value is a ColorProperty, FontProperty or ImageProperty built around a default
' DALTETECColor, DALTETECFonts entry or image path. Table settings take their defaults from inline
' initialisers, while the calendar node assigns most of its defaults in its constructor.
' Attributes on each declared setting attach an ordinal, a GUID ID, a caption and an access level.
Imports SPOT.AppFramework
Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsGeneralNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsGeneralTableAppearanceNode
                Inherits MetaStoreContainer

#Region "Settings Definitions"
                ''' <summary>
                ''' Ordinals in this node run from 1 to 30 with no gaps or repeats, and every
                ''' setting carries a distinct GUID in ID, so a setting added here would keep that
                ''' pattern with ordinal 31 and an unused GUID. Because each property uses an As New
                ''' initialiser, every instance of this node gets its own ColorProperty and
                ''' FontProperty objects rather than sharing one.
                ''' </summary>
                <Ordinal(1)> <ID("{28F388BD-6218-499B-8D84-D6129C896883}")> <Caption("Table Header Background Color")> <Access(AccessLevel.Public)> _
                Public Property TableHeaderBackgroundColor As New ColorProperty(DALTETECColor.White.WithAlpha(0.1))
                <Ordinal(2)> <ID("{C1AC35CA-EF25-4DE6-985C-F438409A41E7}")> <Caption("Table Header Caption Color 1")> <Access(AccessLevel.Public)> _
                Public Property TableHeaderCaptionColor1 As New ColorProperty(DALTETECColor.DarkBlue)
                <Ordinal(3)> <ID("{F40CFF47-EE22-4CFE-B0B0-3436503141F7}")> <Caption("Table Header Caption Color 2")> <Access(AccessLevel.Public)> _
                Public Property TableHeaderCaptionColor2 As New ColorProperty(DALTETECColor.DarkGray)
                ''' <summary>
                ''' In this node the access level follows the property type: every ColorProperty
                ''' setting is marked AccessLevel.Public and every FontProperty setting is marked
                ''' AccessLevel.User, starting here with the header fonts at ordinals 4 and 5.
                ''' </summary>
                <Ordinal(4)> <ID("{F07969B4-D5DC-4475-94ED-C955E12E15A6}")> <Caption("Table Header Font Bold")> <Access(AccessLevel.User)> _
                Public Property TableHeaderFontBold As New FontProperty(DALTETECFonts.TableHeaderTextBold)
                <Ordinal(5)> <ID("{4B662757-0450-486B-A544-4529206C69C0}")> <Caption("Table Header Font")> <Access(AccessLevel.User)> _
                Public Property TableHeaderFont As New FontProperty(DALTETECFonts.TableHeaderText)
                ''' <summary>
                ''' From here the colors come in numbered pairs, 1 and 2, for separator, background
                ''' gradient, highlight, border and text. The selected background at ordinal 12 and
                ''' the selected text color at ordinal 19 are single values between those pairs.
                ''' </summary>
                <Ordinal(6)> <ID("{60E0EAF5-0171-4037-9744-0F4D324A3293}")> <Caption("Table Entry Separator Color 1")> <Access(AccessLevel.Public)> _
                Public Property TableEntrySeparatorColor1 As New ColorProperty(DALTETECColor.Gray.WithAlpha(0.8))
                <Ordinal(7)> <ID("{1DEDC13B-CE96-4AD5-B9ED-6DB0672BDDED}")> <Caption("Table Entry Separator Color 2")> <Access(AccessLevel.Public)> _
                Public Property TableEntrySeparatorColor2 As New ColorProperty(DALTETECColor.White)
                <Ordinal(8)> <ID("{92033851-210A-4E6B-942D-D5118B55D7F6}")> <Caption("Table Entry Odd Background Gradient Color 1")> <Access(AccessLevel.Public)> _
                Public Property TableEntryEvenBackgroundGradientColor1 As New ColorProperty(DALTETECColor.White.WithAlpha(0.1))
                <Ordinal(9)> <ID("{21AF40FD-5FC6-4938-97B1-03352B2D30BA}")> <Caption("Table Entry Odd Background Gradient Color 2")> <Access(AccessLevel.Public)> _
                Public Property TableEntryEvenBackgroundGradientColor2 As New ColorProperty(DALTETECColor.Gray.WithAlpha(0.2))
                <Ordinal(10)> <ID("{BCDCD3E1-392E-495C-82E1-6056E3F2B6EE}")> <Caption("Table Entry Even Background Gradient Color 1")> <Access(AccessLevel.Public)> _
                Public Property TableEntryOddBackgroundGradientColor1 As New ColorProperty(DALTETECColor.Clear)
                <Ordinal(11)> <ID("{7DE10B0D-171E-4346-955F-71471130F0AE}")> <Caption("Table Entry Even Background Gradient Color 2")> <Access(AccessLevel.Public)> _
                Public Property TableEntryOddBackgroundGradientColor2 As New ColorProperty(DALTETECColor.Clear)
                <Ordinal(12)> <ID("{59AE309C-E8D6-4395-BF56-6E420C735107}")> <Caption("Table Entry Selected Background Color")> <Access(AccessLevel.Public)> _
                Public Property TableEntrySelectedBackgroundColor As New ColorProperty(DALTETECColor.Gray.WithAlpha(0.3))
                <Ordinal(13)> <ID("{D310C09A-9557-40B4-B46E-2656EF5EECAE}")> <Caption("Table Entry Highlight Color 1")> <Access(AccessLevel.Public)> _
                Public Property TableEntryHighlightColor1 As New ColorProperty(DALTETECColor.DarkGray.WithAlpha(0.1))
                <Ordinal(14)> <ID("{86FB21BC-3A6F-45FE-B1EB-0817B1A1DB5B}")> <Caption("Table Entry Highlight Color 2")> <Access(AccessLevel.Public)> _
                Public Property TableEntryHighlightColor2 As New ColorProperty(DALTETECColor.DarkBlue.WithAlpha(0.2))
                <Ordinal(15)> <ID("{938F2E8F-4037-44FE-A838-7D18D6F2FE7A}")> <Caption("Table Entry Border Color 1")> <Access(AccessLevel.Public)> _
                Public Property TableEntryBorderColor1 As New ColorProperty(DALTETECColor.DarkGray.WithAlpha(0.6))
                <Ordinal(16)> <ID("{7FC0EB5F-C3E3-4AC4-906A-96ABA50E5925}")> <Caption("Table Entry Border Color 2")> <Access(AccessLevel.Public)> _
                Public Property TableEntryBorderColor2 As New ColorProperty(DALTETECColor.DarkBlue.WithAlpha(0.8))
                <Ordinal(17)> <ID("{C79F0130-540F-42EF-9246-74C426DF1E7E}")> <Caption("Table Entry Text Color 1")> <Access(AccessLevel.Public)> _
                Public Property TableEntryTextColor1 As New ColorProperty(DALTETECColor.DarkBlue)
                <Ordinal(18)> <ID("{6CEC54B5-1066-4B75-966F-32C7E69E3072}")> <Caption("Table Entry Text Color 2")> <Access(AccessLevel.Public)> _
                Public Property TableEntryTextColor2 As New ColorProperty(DALTETECColor.DarkGray)
                <Ordinal(19)> <ID("{4481DED9-2672-4C65-8735-8EAA0CFCCD71}")> <Caption("Table Entry Selected Text Color")> <Access(AccessLevel.Public)> _
                Public Property TableEntrySelectedTextColor As New ColorProperty(DALTETECColor.DarkGray)
                ''' <summary>
                ''' Ordinals 20 to 30 are all fonts, covering entry title, entry text, details text
                ''' and sub text, with bold, semibold and light variants. The title uses the
                ''' TableEntryTitleSemibold entry, which is a different DALTETECFonts member from
                ''' the TableEntryTextSemibold entry behind TableEntryTextFontSemibold.
                ''' </summary>
                <Ordinal(20)> <ID("{5CFD1258-2920-482E-B231-9E48EE0F5E38}")> <Caption("Table Entry Title Font")> <Access(AccessLevel.User)> _
                Public Property TableEntryTitleFont As New FontProperty(DALTETECFonts.TableEntryTitleSemibold)
                <Ordinal(21)> <ID("{DD975A82-7D75-4AAA-8D77-EF3A0A1CE719}")> <Caption("Table Entry Text Font")> <Access(AccessLevel.User)> _
                Public Property TableEntryTextFont As New FontProperty(DALTETECFonts.TableEntryText)
                <Ordinal(22)> <ID("{5AE8FBFD-37A3-46F6-8A46-2424EF919F9D}")> <Caption("Table Entry Text Font Bold")> <Access(AccessLevel.User)> _
                Public Property TableEntryTextFontBold As New FontProperty(DALTETECFonts.TableEntryTextBold)
                <Ordinal(23)> <ID("{B596984A-3B18-4A5F-89D7-76F0CE049175}")> <Caption("Table Entry Text Font Semibold")> <Access(AccessLevel.User)> _
                Public Property TableEntryTextFontSemibold As New FontProperty(DALTETECFonts.TableEntryTextSemibold)
                <Ordinal(24)> <ID("{483DF3B6-72B4-43B2-8179-3D84AD38EDDF}")> <Caption("Table Entry Text Font Light")> <Access(AccessLevel.User)> _
                Public Property TableEntryTextFontLight As New FontProperty(DALTETECFonts.TableEntryTextLight)
                <Ordinal(25)> <ID("{C3C91D64-1060-42C9-B14A-6EA381831101}")> <Caption("Table Details Text Font")> <Access(AccessLevel.User)> _
                Public Property TableDetailsTextFont As New FontProperty(DALTETECFonts.TableDetailsText)
                <Ordinal(26)> <ID("{0FB2315F-70FD-4E5A-BF49-8E74C1CCDE4F}")> <Caption("Table Details Text Font Semibold")> <Access(AccessLevel.User)> _
                Public Property TableDetailsTextFontSemibold As New FontProperty(DALTETECFonts.TableDetailsTextSemibold)
                <Ordinal(27)> <ID("{9B993A75-222F-4C59-94C3-DFCAF27FA1A0}")> <Caption("Table Details Text Font Bold")> <Access(AccessLevel.User)> _
                Public Property TableDetailsTextFontBold As New FontProperty(DALTETECFonts.TableDetailsTextBold)
                <Ordinal(28)> <ID("{EDDEF398-4D1F-49C5-AD5A-C8A810C3C2FC}")> <Caption("Table Details Text Font Light")> <Access(AccessLevel.User)> _
                Public Property TableDetailsTextFontLight As New FontProperty(DALTETECFonts.TableDetailsTextLight)
                <Ordinal(29)> <ID("{C8F8C4DB-CC39-4143-B03F-8E7501821FDC}")> <Caption("Table Sub Text Font")> <Access(AccessLevel.User)> _
                Public Property TableSubTextFont As New FontProperty(DALTETECFonts.TableSubText)
                <Ordinal(30)> <ID("{F5026B52-395D-4065-B5B2-A351D5AE8A2C}")> <Caption("Table Sub Text Font Bold")> <Access(AccessLevel.User)> _
                Public Property TableSubTextFontBold As New FontProperty(DALTETECFonts.TableSubTextBold)
#End Region

            End Class

            Partial Public Class ViewSettingsGeneralCalendarAppearanceNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' The constructor body runs after the base MetaStoreContainer constructor and
                ''' after the inline initialiser of CalendarBackgroundColor. As a result,
                ''' CalendarBackgroundColor already holds its Clear default while the eleven
                ''' assignments below set the rest. Each construction creates new property objects,
                ''' so a freshly built calendar node shares none of them with another node.
                ''' </summary>
                Public Sub New()
                    CalendarHeaderFont = New FontProperty(DALTETECFonts.LargeFieldTextLight)
                    CalendarHeaderColor = New ColorProperty(DALTETECColor.DarkGray)
                    ' The next and previous header icons are loaded by path with the same two
                    ' numeric arguments, 0 and 0, and differ only in the image name.
                    CalendarHeaderNextIcon = New ImageProperty("General\ArrowNext", 0, 0)
                    CalendarHeaderPreviousIcon = New ImageProperty("General\ArrowPrev", 0, 0)
                    ' The calendar reuses table defaults. Weekday labels use the same
                    ' TableHeaderTextBold entry as TableHeaderFontBold, and the title font uses
                    ' the TableEntryTextSemibold entry behind TableEntryTextFontSemibold. They are
                    ' still separate FontProperty objects built from those entries.
                    CalendarWeekdayFont = New FontProperty(DALTETECFonts.TableHeaderTextBold)
                    CalendarWeekdayColor = New ColorProperty(DALTETECColor.DarkBlue)
                    CalendarTitleFont = New FontProperty(DALTETECFonts.TableEntryTextSemibold)
                    CalendarTitleDefaultColor = New ColorProperty(DALTETECColor.DarkGray)
                    ' Today's title is set apart from other days by DarkBlue against the DarkGray
                    ' default, and the selection pairs a DarkBlue background with a White
                    ' foreground.
                    CalendarTitleTodayColor = New ColorProperty(DALTETECColor.DarkBlue)
                    CalendarSelectionBackgroundColor = New ColorProperty(DALTETECColor.DarkBlue)
                    CalendarSelectionForegroundColor = New ColorProperty(DALTETECColor.White)
                End Sub

#Region "Settings Definitions"
                ''' <summary>
                ''' This is the one calendar setting declared with attributes here, and its ordinal
                ''' starts again at 1 within its own node, as the table node's do. Its Clear default
                ''' matches TableEntryOddBackgroundGradientColor1 and 2 in the table node.
                ''' </summary>
                <Ordinal(1)> <ID("{40F92372-F6EE-4047-ADF3-329DE7E3896E}")> <Caption("Calendar Background Color")> <Access(AccessLevel.Public)> _
                Public Property CalendarBackgroundColor As New ColorProperty(DALTETECColor.Clear)
#End Region

            End Class

        End Class
    End Class
End Class
End Namespace
