Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits SPOT.AppFramework.MetaStoreContainer

#Region "ViewSettingsNode"
    Partial Public Class ViewSettingsNode
        Inherits SPOT.AppFramework.MetaStoreContainer

#Region "ViewSettingsStoresNode"
        Partial Public Class ViewSettingsStoresNode
            Inherits SPOT.AppFramework.MetaStoreContainer

#Region "Methods"

            ''' <summary>
            ''' Builds every setting with its default. Each property gets its own new object, so
            ''' settings that share a default text, such as "Store Hours" or "Day", can later differ
            ''' without affecting each other.
            ''' </summary>
            Public Sub New()
                ' The base constructor runs before any assignment below, so anything that reads
                ' these properties during MyBase.New still sees Nothing.
                MyBase.New()

                ' Each assignment in this constructor goes through the public property setter
                ' rather than the backing field, so any check or side effect later added to a
                ' setter would also run here during construction. The assignments follow the
                ' ordinal order of the properties, from ViewTitle at 1 to
                ' HolidayScheduleCaptionColor at 33, so each default can be matched to its
                ' attribute block by position.
                Me.ViewTitle = New SPOT.AppFramework.StringProperty("Stores", Nothing, False)
                ' Every StringProperty in this constructor is built the same way: the default text
                ' first, then Nothing and False. A new text setting copied from any of these lines
                ' therefore gets the same construction as its neighbours.
                Me.TablePrimaryLocationHeader = New SPOT.AppFramework.StringProperty("My Location", Nothing, False)
                ' The parentheses in "Other Location(s)" are ordinary characters. Unlike the two
                ' popup captions further down, this text holds no {0} placeholder, so there is no
                ' slot to preserve when it is edited.
                Me.TableOtherLocationsHeader = New SPOT.AppFramework.StringProperty("Other Location(s)", Nothing, False)
                ' Ordinals 4 to 6 belong to the three table-entry button captions assigned here
                ' and on the next two lines, in that order.
                Me.TableEntryHoursButtonCaption = New SPOT.AppFramework.StringProperty("Store Hours", Nothing, False)
                ' "Call Now" is only the button text. The calling popup has its own title and
                ' prompt at ordinals 10 and 11, so renaming the call action everywhere means
                ' editing up to three defaults.
                Me.TableEntryCallButtonCaption = New SPOT.AppFramework.StringProperty("Call Now", Nothing, False)
                ' Likewise, "Directions" is only the button text. The directions popup has
                ' separate title and prompt settings at ordinals 12 and 13.
                Me.TableEntryDirectionsButtonCaption = New SPOT.AppFramework.StringProperty("Directions", Nothing, False)
                ' This popup title is ordinal 7, and its colour comes next at ordinal 8, the same
                ' title-then-colour pairing the holiday schedule uses at 26 and 27.
                Me.StoreHoursPopupTitle = New SPOT.AppFramework.StringProperty("Store Hours", Nothing, False)
                ' Unlike the two header backgrounds built from a raw integer, this colour uses a
                ' named DALTETECColor member, so it follows whatever value that member has.
                ' ColorProperty gets an empty string where StringProperty gets Nothing, and this
                ' colour is not one of the four set empty at the end of the constructor.
                Me.StoreHoursPopupTitleColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkBlue, "", False)
                ' Plain default text at ordinal 9, with no placeholder, sitting between the store
                ' hours popup colour and the call popup settings.
                Me.NoStoresCaption = New SPOT.AppFramework.StringProperty("No Stores", Nothing, False)
                ' The call popup is split into a title and a prompt. This title has no
                ' placeholder, so an inserted value can appear only in the prompt assigned after
                ' it.
                Me.CallStorePopupTitle = New SPOT.AppFramework.StringProperty("Call Store", Nothing, False)
                ' {0} marks where a single value is inserted into the prompt. If the text is
                ' filled with String.Format and one argument, a {1} or an unmatched brace throws
                ' FormatException, so keep exactly one {0} and double any literal braces.
                Me.CallStorePopupCaption = New SPOT.AppFramework.StringProperty("Call {0}?", Nothing, False)
                ' Plain title text at ordinal 12. It follows the same title-plus-prompt split as
                ' the call popup, with the {0} slot only in the prompt.
                Me.DirectionsPopupTitle = New SPOT.AppFramework.StringProperty("Show Directions", Nothing, False)
                ' Same single {0} rule as CallStorePopupCaption above.
                Me.DirectionsPopupCaption = New SPOT.AppFramework.StringProperty("Show directions to {0}?", Nothing, False)
                ' 15724527 is not a named DALTETECColor member. CType turns the integer into the enum
                ' without any range check. HolidayScheduleHeaderBackgroundColor repeats the same
                ' literal, so the two headers only stay alike if both lines are edited together.
                Me.StoreHoursHeaderBackgroundColor = New SPOT.AppFramework.ColorProperty(CType(15724527, SPOT.AppFramework.DALTETECColor), "", False)
                ' DarkGray is the default for four colour settings: both header foregrounds and
                ' both caption colours. Each is built as a separate ColorProperty, so changing
                ' that shared look means editing all four lines, and only the two caption colours
                ' among them are set empty later.
                Me.StoreHoursHeaderForegroundColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkGray, "", False)
                ' Day column header for store hours at ordinal 16. The holiday table has its own
                ' day header at ordinal 32, so the two tables can be labelled independently.
                Me.StoreHoursDayHeader = New SPOT.AppFramework.StringProperty("Day", Nothing, False)
                ' The open column has both a text header here at ordinal 17 and an icon setting
                ' two statements down at ordinal 18.
                Me.StoreHoursOpenHeader = New SPOT.AppFramework.StringProperty("Open", Nothing, False)
                ' This is the only ImageProperty in this node, and its two zero arguments are
                ' passed as they stand.
                Me.StoreHoursOpenIcon = New SPOT.AppFramework.ImageProperty("General\Check", 0, 0)
                ' Opening and closing time headers sit next to each other at ordinals 19 and 20,
                ' right after the open icon, in the same order as their declarations below.
                Me.StoreHoursOpeningTimeHeader = New SPOT.AppFramework.StringProperty("Opening Time", Nothing, False)
                Me.StoreHoursClosingTimeHeader = New SPOT.AppFramework.StringProperty("Closing Time", Nothing, False)
                ' Default text at ordinal 21, assigned just before the time format that follows it
                ' in ordinal order.
                Me.StoreHoursClosedTitle = New SPOT.AppFramework.StringProperty("Closed", Nothing, False)
                ' This is a .NET custom time format when given to DateTime.ToString: h is the hour
                ' on a 12-hour clock without a leading zero, mm is two-digit minutes, and tt is
                ' the current culture's AM/PM designator. For example, 17:05 gives "5:05 PM" and
                ' 09:30 gives "9:30 AM". In a culture with empty designators the result ends in a
                ' trailing space.
                Me.StoreHoursTimeFormat = New SPOT.AppFramework.StringProperty("h:mm tt", Nothing, False)
                ' DarkGray is only the starting value here. This same object also receives a
                ' SetValueAsEmpty call near the end, so after construction it is in a different
                ' state from the header foreground colours that share the DarkGray default.
                Me.StoreHoursCaptionColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkGray, "", False)
                ' The primary and non-primary PIN colours default to different named colours,
                ' Orange here and Yellow next. The two kinds of PIN therefore stay distinguishable
                ' unless both defaults are edited to the same value.
                Me.StorePrimaryPINColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.Orange, "", False)
                Me.StoreNonPrimaryPINColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.Yellow, "", False)
                ' Holiday section title text at ordinal 26, with its colour assigned next at
                ' ordinal 27.
                Me.HolidayScheduleTitle = New SPOT.AppFramework.StringProperty("Holiday Schedule", Nothing, False)
                ' Red is used by no other colour setting in this node, so the holiday title is the
                ' only default in that colour.
                Me.HolidayScheduleTitleColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.Red, "", False)
                ' Same integer cast and value as StoreHoursHeaderBackgroundColor, kept separate so
                ' either can be changed alone.
                Me.HolidayScheduleHeaderBackgroundColor = New SPOT.AppFramework.ColorProperty(CType(15724527, SPOT.AppFramework.DALTETECColor), "", False)
                ' This mirrors the store hours header foreground default of DarkGray. The two are
                ' separate objects, so keeping them matched after a change means editing both
                ' lines.
                Me.HolidayScheduleHeaderForegroundColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkGray, "", False)
                ' The holiday table headers run Date, Holiday and Day at ordinals 30 to 32, in the
                ' same order as these three assignments.
                Me.HolidayScheduleDateHeader = New SPOT.AppFramework.StringProperty("Date", Nothing, False)
                Me.HolidayScheduleNameHeader = New SPOT.AppFramework.StringProperty("Holiday", Nothing, False)
                ' Same default text as the store hours day header, but a separate setting with its
                ' own ID at ordinal 32.
                Me.HolidayScheduleDayHeader = New SPOT.AppFramework.StringProperty("Day", Nothing, False)
                ' This is the last default. The SetValueAsEmpty calls below need all four of their
                ' colour objects to exist already, or they throw NullReferenceException. New
                ' defaults belong above this point, and those calls stay last.
                Me.HolidayScheduleCaptionColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkGray, "", False)

                ' make sure this exists now
                Me.StorePrimaryPINColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                ' Only the two PIN colours and the two caption colours are set empty at root level.
                ' The other six colour settings keep just their constructor defaults.
                Me.StoreNonPrimaryPINColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                ' All four SetValueAsEmpty calls pass the same three arguments, ValueLevel.Default
                ' and two String.Empty values, so the four colours end construction in the same
                ' kind of state. A colour added to this group would take an identical call
                ' alongside these.
                Me.StoreHoursCaptionColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                ' This is the constructor's final statement. After New returns, all 33 backing
                ' fields have been assigned through their setters, and these four colours have had
                ' SetValueAsEmpty applied.
                Me.HolidayScheduleCaptionColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)

            End Sub

#End Region

#Region "Properties"

            ''' <summary>
            ''' Every setting follows one pattern: a backing field, then Ordinal, ID, Caption and
            ''' Access attributes. Ordinals run 1 to 33 in declaration order with no gaps or
            ''' repeats, and every ID is a distinct GUID. A new setting therefore needs ordinal 34
            ''' and a freshly generated GUID, never a copied one.
            ''' </summary>
            Private _ViewTitle As SPOT.AppFramework.StringProperty
            ''' <summary>
            ''' AccessLevel.ReadOnly is attribute metadata only. It does not stop code from calling
            ''' the public setter.
            ''' </summary>
            <SPOT.AppFramework.OrdinalAttribute(1)>
            <SPOT.AppFramework.IDAttribute("{52D1978A-C0D8-4085-AF76-F00D176DB384}")>
            <SPOT.AppFramework.CaptionAttribute("View Title")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property ViewTitle() As SPOT.AppFramework.StringProperty
                Get
                    ' This returns Nothing only after the setter has been given Nothing, because
                    ' the constructor always assigns an object first.
                    Return Me._ViewTitle
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    ' The setter swaps the whole StringProperty object rather than its value, so
                    ' code that kept the old object keeps seeing the old one.
                    Me._ViewTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for ordinal 2. Only code inside ViewSettingsStoresNode can reach it
            ''' directly; everything else goes through TablePrimaryLocationHeader, whose accessors
            ''' do nothing beyond a plain read or write.
            ''' </summary>
            Private _TablePrimaryLocationHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(2)>
            <SPOT.AppFramework.IDAttribute("{5302B51E-FE37-42B3-9161-6132AFCB5CC5}")>
            <SPOT.AppFramework.CaptionAttribute("Table Primary Location Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property TablePrimaryLocationHeader() As SPOT.AppFramework.StringProperty
                Get
                    ' No default is substituted and no object is created on read, so callers get
                    ' exactly what the setter last stored.
                    Return Me._TablePrimaryLocationHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    ' The value is stored without any check, so nothing here keeps a replacement
                    ' consistent with the default text, its placeholder rules or its type of
                    ' content.
                    Me._TablePrimaryLocationHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for ordinal 3. Like every field in this region, it sits directly above
            ''' its attribute block, so field and property move together when settings are
            ''' reordered.
            ''' </summary>
            Private _TableOtherLocationsHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(3)>
            <SPOT.AppFramework.IDAttribute("{4F8F8CD7-C816-49F3-9BE4-976F352A7E6E}")>
            <SPOT.AppFramework.CaptionAttribute("Table Other Locations Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property TableOtherLocationsHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._TableOtherLocationsHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    ' The setter raises no event and calls nothing on the base container, so
                    ' anything that has already read this setting is not told about a replacement.
                    Me._TableOtherLocationsHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the hours button caption, ordinal 4, first of the three
            ''' table-entry buttons.
            ''' </summary>
            Private _TableEntryHoursButtonCaption As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(4)>
            <SPOT.AppFramework.IDAttribute("{F87FEE0B-8585-4C7D-928A-E138D5D906D6}")>
            <SPOT.AppFramework.CaptionAttribute("Table Entry Hours Button Caption")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property TableEntryHoursButtonCaption() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._TableEntryHoursButtonCaption
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._TableEntryHoursButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the call button caption, ordinal 5. It is unrelated to the call
            ''' popup fields at ordinals 10 and 11 except by name.
            ''' </summary>
            Private _TableEntryCallButtonCaption As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(5)>
            <SPOT.AppFramework.IDAttribute("{B216C6B9-CAB2-4883-A78A-80BAC9C713BB}")>
            <SPOT.AppFramework.CaptionAttribute("Table Entry Call Button Caption")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property TableEntryCallButtonCaption() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._TableEntryCallButtonCaption
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._TableEntryCallButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the directions button caption, ordinal 6, last of the three
            ''' table-entry buttons.
            ''' </summary>
            Private _TableEntryDirectionsButtonCaption As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(6)>
            <SPOT.AppFramework.IDAttribute("{B54020BF-4F0D-49D7-8E44-3652E96BB55A}")>
            <SPOT.AppFramework.CaptionAttribute("Table Entry Directions Button Caption")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property TableEntryDirectionsButtonCaption() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._TableEntryDirectionsButtonCaption
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._TableEntryDirectionsButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the store hours popup title, ordinal 7. It starts with the same
            ''' text as the hours button caption but is an independent setting.
            ''' </summary>
            Private _StoreHoursPopupTitle As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(7)>
            <SPOT.AppFramework.IDAttribute("{D6D3D7D6-A0A1-4F43-9768-FC96879DC2FF}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Popup Title")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursPopupTitle() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._StoreHoursPopupTitle
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._StoreHoursPopupTitle = value
                End Set
            End Property

            ''' <summary>
            ''' This field holds a ColorProperty rather than a StringProperty. The fields in this
            ''' region mix the two types plus one ImageProperty, so a declared type must match the
            ''' constructor call that fills it.
            ''' </summary>
            Private _StoreHoursPopupTitleColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(8)>
            <SPOT.AppFramework.IDAttribute("{6CF0A5B1-3EA6-4E9D-A47A-D78E4AC67D3F}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Popup Title Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursPopupTitleColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._StoreHoursPopupTitleColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    Me._StoreHoursPopupTitleColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for ordinal 9, a plain caption with no placeholder.
            ''' </summary>
            Private _NoStoresCaption As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(9)>
            <SPOT.AppFramework.IDAttribute("{2ED40A78-A25E-460F-A18E-35C001E7B8A5}")>
            <SPOT.AppFramework.CaptionAttribute("No Stores Caption")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property NoStoresCaption() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._NoStoresCaption
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._NoStoresCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the call popup title, ordinal 10, paired with the prompt at
            ''' ordinal 11.
            ''' </summary>
            Private _CallStorePopupTitle As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(10)>
            <SPOT.AppFramework.IDAttribute("{3E1BF0B4-C97E-4D7F-A74B-2953F9187833}")>
            <SPOT.AppFramework.CaptionAttribute("Call Store Popup Title")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property CallStorePopupTitle() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._CallStorePopupTitle
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._CallStorePopupTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Holds the prompt with the {0} slot. With the default text and a single argument
            ''' "Store 12", formatting gives "Call Store 12?".
            ''' </summary>
            Private _CallStorePopupCaption As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(11)>
            <SPOT.AppFramework.IDAttribute("{89B04983-824F-4185-97F5-98227C172BA5}")>
            <SPOT.AppFramework.CaptionAttribute("Call Store Popup Caption")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property CallStorePopupCaption() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._CallStorePopupCaption
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._CallStorePopupCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the directions popup title, ordinal 12, paired with the prompt at
            ''' ordinal 13.
            ''' </summary>
            Private _DirectionsPopupTitle As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(12)>
            <SPOT.AppFramework.IDAttribute("{CAB5D006-71A9-4DE0-A2C5-E53AE626E1D0}")>
            <SPOT.AppFramework.CaptionAttribute("Directions Popup Title")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property DirectionsPopupTitle() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._DirectionsPopupTitle
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._DirectionsPopupTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Holds the directions prompt. With the default text and a single argument "Store 12",
            ''' formatting gives "Show directions to Store 12?".
            ''' </summary>
            Private _DirectionsPopupCaption As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(13)>
            <SPOT.AppFramework.IDAttribute("{7E55DD5C-AD47-4522-B76E-E5A5567D04B5}")>
            <SPOT.AppFramework.CaptionAttribute("Directions Popup Caption")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property DirectionsPopupCaption() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._DirectionsPopupCaption
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._DirectionsPopupCaption = value
                End Set
            End Property

            ''' <summary>
            ''' This starts from the integer-cast colour. Because the setter accepts any
            ''' ColorProperty, a replacement may use a named member instead.
            ''' </summary>
            Private _StoreHoursHeaderBackgroundColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(14)>
            <SPOT.AppFramework.IDAttribute("{354FA96D-AA0C-4A59-B4B4-A7C161BB5ABA}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Header Background Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursHeaderBackgroundColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._StoreHoursHeaderBackgroundColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    Me._StoreHoursHeaderBackgroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the store hours header foreground, ordinal 15, one of the four
            ''' DarkGray defaults.
            ''' </summary>
            Private _StoreHoursHeaderForegroundColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(15)>
            <SPOT.AppFramework.IDAttribute("{B91FB23B-28CF-4B81-853B-56F09587317E}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Header Foreground Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursHeaderForegroundColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._StoreHoursHeaderForegroundColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    Me._StoreHoursHeaderForegroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the store hours day header, ordinal 16.
            ''' </summary>
            Private _StoreHoursDayHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(16)>
            <SPOT.AppFramework.IDAttribute("{9F541F34-9484-4C85-A040-114C867F14A8}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Day Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursDayHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._StoreHoursDayHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._StoreHoursDayHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the open column's text header, ordinal 17, which sits directly
            ''' before the open icon.
            ''' </summary>
            Private _StoreHoursOpenHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(17)>
            <SPOT.AppFramework.IDAttribute("{1D4A918A-EEA5-4FE9-8B38-CE0B1D2186E7}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Open Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursOpenHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._StoreHoursOpenHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._StoreHoursOpenHeader = value
                End Set
            End Property

            ''' <summary>
            ''' This is the only ImageProperty field here, so code that walks these settings by type
            ''' meets it exactly once, at ordinal 18.
            ''' </summary>
            Private _StoreHoursOpenIcon As SPOT.AppFramework.ImageProperty
            ''' <summary>
            ''' The DPI tag appears on this setting alone, so code looking for it finds only the
            ''' open icon in this node.
            ''' </summary>
            <SPOT.AppFramework.OrdinalAttribute(18)>
            <SPOT.AppFramework.IDAttribute("{6AA2CC48-D7CD-4FB0-9BE6-45FBD4B7B1A2}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Open Icon")>
            <SPOT.AppFramework.TagAttribute("DPI")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursOpenIcon() As SPOT.AppFramework.ImageProperty
                Get
                    Return Me._StoreHoursOpenIcon
                End Get
                Set(ByVal value As SPOT.AppFramework.ImageProperty)
                    ' A replacement ImageProperty does not inherit the "General\Check" path or the
                    ' zero arguments set in the constructor.
                    Me._StoreHoursOpenIcon = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the opening time header, ordinal 19.
            ''' </summary>
            Private _StoreHoursOpeningTimeHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(19)>
            <SPOT.AppFramework.IDAttribute("{D2C3B941-287F-4D80-86EF-B79264C15F23}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Opening Time Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursOpeningTimeHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._StoreHoursOpeningTimeHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._StoreHoursOpeningTimeHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the closing time header, ordinal 20.
            ''' </summary>
            Private _StoreHoursClosingTimeHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(20)>
            <SPOT.AppFramework.IDAttribute("{3025EBF8-5606-4936-B336-AF0D7823F27A}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Closing Time Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursClosingTimeHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._StoreHoursClosingTimeHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._StoreHoursClosingTimeHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the closed-state text, ordinal 21.
            ''' </summary>
            Private _StoreHoursClosedTitle As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(21)>
            <SPOT.AppFramework.IDAttribute("{5958DBCF-CD2C-47D0-AF51-61141C2D23BA}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Closed Title")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursClosedTitle() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._StoreHoursClosedTitle
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._StoreHoursClosedTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Holds the format text from the constructor, "h:mm tt" by default. A replacement that
            ''' is not a valid .NET date/time format would make DateTime.ToString throw
            ''' FormatException where it is applied.
            ''' </summary>
            Private _StoreHoursTimeFormat As SPOT.AppFramework.StringProperty
            ''' <summary>
            ''' Ordinal 22 sits between the closed title and the caption colour. If the format were
            ''' replaced with "HH:mm", 17:05 would give "17:05" with no AM/PM designator, and 09:30
            ''' would give "09:30" with a leading zero.
            ''' </summary>
            <SPOT.AppFramework.OrdinalAttribute(22)>
            <SPOT.AppFramework.IDAttribute("{65D7B9D8-111A-4451-BDBC-282F8A778BEE}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Time Format")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursTimeFormat() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._StoreHoursTimeFormat
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    ' The new format text is stored as given, so an invalid pattern would surface
                    ' only when it is applied, not here.
                    Me._StoreHoursTimeFormat = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the store hours caption colour, ordinal 23, one of the four
            ''' colours set empty by the constructor.
            ''' </summary>
            Private _StoreHoursCaptionColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(23)>
            <SPOT.AppFramework.IDAttribute("{9F6FC153-27F0-49BF-A673-9CFB09D673DB}")>
            <SPOT.AppFramework.CaptionAttribute("Store Hours Caption Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreHoursCaptionColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._StoreHoursCaptionColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    ' Assigning a new object discards the one the constructor set empty at App
                    ' level. The replacement carries only the state it was built with.
                    Me._StoreHoursCaptionColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the primary PIN colour, ordinal 24, whose default of Orange
            ''' differs from the non-primary default of Yellow.
            ''' </summary>
            Private _StorePrimaryPINColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(24)>
            <SPOT.AppFramework.IDAttribute("{C5079B8D-2D6B-4FCA-8108-7CF1CCAA5878}")>
            <SPOT.AppFramework.CaptionAttribute("Store Primary PIN Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StorePrimaryPINColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._StorePrimaryPINColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    ' Replacing this object discards the root-level empty value set in the
                    ' constructor. Call SetValueAsEmpty on the new object if the same state is
                    ' needed.
                    Me._StorePrimaryPINColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the non-primary PIN colour, ordinal 25, the second of the two PIN
            ''' colours set empty by the constructor.
            ''' </summary>
            Private _StoreNonPrimaryPINColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(25)>
            <SPOT.AppFramework.IDAttribute("{B6B92C50-5E13-400A-A7F0-308C3C7736C9}")>
            <SPOT.AppFramework.CaptionAttribute("Store Non-Primary Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property StoreNonPrimaryPINColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._StoreNonPrimaryPINColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    ' Same as StorePrimaryPINColor: a replacement loses the root-level empty value
                    ' set in the constructor.
                    Me._StoreNonPrimaryPINColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the holiday section title, ordinal 26.
            ''' </summary>
            Private _HolidayScheduleTitle As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(26)>
            <SPOT.AppFramework.IDAttribute("{2F242D76-47FD-4FE5-96C1-346AB1274316}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Title")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleTitle() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._HolidayScheduleTitle
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._HolidayScheduleTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the holiday title colour, ordinal 27, the only Red default in this
            ''' node and not among the colours set empty.
            ''' </summary>
            Private _HolidayScheduleTitleColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(27)>
            <SPOT.AppFramework.IDAttribute("{89072263-17BC-456F-A82D-C721ECF77311}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Title Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleTitleColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._HolidayScheduleTitleColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    Me._HolidayScheduleTitleColor = value
                End Set
            End Property

            ''' <summary>
            ''' Holiday header background, ordinal 28: the same starting colour as ordinal 14, but
            ''' an independent setting with its own ID.
            ''' </summary>
            Private _HolidayScheduleHeaderBackgroundColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(28)>
            <SPOT.AppFramework.IDAttribute("{0FE3E639-CDEB-4536-B40C-A91704985E47}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Header Background Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleHeaderBackgroundColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._HolidayScheduleHeaderBackgroundColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    Me._HolidayScheduleHeaderBackgroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the holiday header foreground, ordinal 29, one of the four
            ''' DarkGray defaults.
            ''' </summary>
            Private _HolidayScheduleHeaderForegroundColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(29)>
            <SPOT.AppFramework.IDAttribute("{69934008-1536-4372-B9FE-415D12B1C758}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Header Foreground Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleHeaderForegroundColor() As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._HolidayScheduleHeaderForegroundColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    Me._HolidayScheduleHeaderForegroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the holiday date header, ordinal 30, first of the three holiday
            ''' column headers.
            ''' </summary>
            Private _HolidayScheduleDateHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(30)>
            <SPOT.AppFramework.IDAttribute("{35667444-EE25-450C-B673-FDAAE0B9965D}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Date Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleDateHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._HolidayScheduleDateHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._HolidayScheduleDateHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the holiday name header, ordinal 31.
            ''' </summary>
            Private _HolidayScheduleNameHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(31)>
            <SPOT.AppFramework.IDAttribute("{CF00062A-4643-4ED0-900E-A06C10D343C4}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Name Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleNameHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._HolidayScheduleNameHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._HolidayScheduleNameHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the holiday day header, ordinal 32. It shares its default text
            ''' with ordinal 16 but not its object.
            ''' </summary>
            Private _HolidayScheduleDayHeader As SPOT.AppFramework.StringProperty
            <SPOT.AppFramework.OrdinalAttribute(32)>
            <SPOT.AppFramework.IDAttribute("{11F1DD0C-5BB7-443A-A6B8-CF5D38315663}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Day Header")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleDayHeader() As SPOT.AppFramework.StringProperty
                Get
                    Return Me._HolidayScheduleDayHeader
                End Get
                Set(ByVal value As SPOT.AppFramework.StringProperty)
                    Me._HolidayScheduleDayHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Backing field for the last setting, ordinal 33. It is also the last colour the
            ''' constructor sets empty.
            ''' </summary>
            Private _HolidayScheduleCaptionColor As SPOT.AppFramework.ColorProperty
            <SPOT.AppFramework.OrdinalAttribute(33)>
            <SPOT.AppFramework.IDAttribute("{9B126F37-2AED-42B6-90CE-6759039EF932}")>
            <SPOT.AppFramework.CaptionAttribute("Holiday Schedule Caption Color")>
            <SPOT.AppFramework.AccessAttribute(SPOT.AppFramework.AccessLevel.ReadOnly)>
            Public Property HolidayScheduleCaptionColor() As SPOT.AppFramework.ColorProperty
                Get
                    ' As with every getter here, this returns the stored field with no fallback,
                    ' so a value the setter replaced is never restored from the constructor
                    ' default.
                    Return Me._HolidayScheduleCaptionColor
                End Get
                Set(ByVal value As SPOT.AppFramework.ColorProperty)
                    ' A replacement loses the root-level empty value the constructor set on the
                    ' original object.
                    Me._HolidayScheduleCaptionColor = value
                End Set
            End Property

#End Region

        End Class
#End Region

    End Class
#End Region

End Class
End Namespace
