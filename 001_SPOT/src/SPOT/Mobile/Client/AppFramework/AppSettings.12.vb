' Defines default general view settings for the mobile client as a tree of nested containers, each
' derived from MetaStoreContainer: calendar styling, phone-type captions, wait-message captions
' and alert or error texts. Each setting is a typed property object (FontProperty, ColorProperty,
' ImageProperty or StringProperty). Attributes give each one an ordinal, a GUID identifier, a
' display caption and an access level. The calendar node keeps explicit backing fields with no
' starting values. The other nodes seed default texts through auto-property initializers or, for
' the alert node, in its constructor. The members here only store and return values; none of them
' calls another.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsGeneralNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsGeneralCalendarAppearanceNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Backing fields for the calendar appearance properties below. None has an
                ''' initializer, so each getter returns Nothing until a setter or other code assigns
                ''' a value, and callers reading these should expect Nothing.
                ''' </summary>
                Private _CalendarHeaderFont As FontProperty
                Private _CalendarHeaderColor As ColorProperty
                Private _CalendarHeaderNextIcon As ImageProperty
                Private _CalendarHeaderPreviousIcon As ImageProperty
                Private _CalendarWeekdayFont As FontProperty
                Private _CalendarWeekdayColor As ColorProperty
                ''' <summary>
                ''' Title styling pairs one font with two colours, one for ordinary days and one for
                ''' today, so changing the font affects both cases while the colours stay separate.
                ''' </summary>
                Private _CalendarTitleFont As FontProperty
                Private _CalendarTitleDefaultColor As ColorProperty
                Private _CalendarTitleTodayColor As ColorProperty
                Private _CalendarSelectionBackgroundColor As ColorProperty
                Private _CalendarSelectionForegroundColor As ColorProperty

                ''' <summary>
                ''' Ordinals in this class rise by one in declaration order, from 2 to 12, and every
                ''' property carries its own GUID in ID. A new setting should take a fresh GUID and
                ''' fit into this sequence.
                ''' </summary>
                <Ordinal(2), ID("{654032DA-014A-47F9-BB0F-5DCC03676034}"), Caption("Calendar Header Font"), Access(AccessLevel.Public)>
                Public Property CalendarHeaderFont As FontProperty
                    Get
                        Return _CalendarHeaderFont
                    End Get
                    Set(value As FontProperty)
                        ' The setter stores the given reference as is, with no null check and no
                        ' change notification, so assigning Nothing simply clears the setting.
                        _CalendarHeaderFont = value
                    End Set
                End Property

                <Ordinal(3), ID("{AB789499-18FD-490F-B632-F9CDBB440C7B}"), Caption("Calendar Header Color"), Access(AccessLevel.Public)>
                Public Property CalendarHeaderColor As ColorProperty
                    Get
                        Return _CalendarHeaderColor
                    End Get
                    Set(value As ColorProperty)
                        _CalendarHeaderColor = value
                    End Set
                End Property

                ''' <summary>
                ''' Only the two header navigation icons in this class carry Tag("DPI"); the font
                ''' and colour settings have no tag.
                ''' </summary>
                <Ordinal(4), ID("{98ED97DF-F3AC-4D91-AC2F-753EF0B3A815}"), Caption("Calendar Header Next Icon"), Tag("DPI"), Access(AccessLevel.Public)>
                Public Property CalendarHeaderNextIcon As ImageProperty
                    Get
                        Return _CalendarHeaderNextIcon
                    End Get
                    Set(value As ImageProperty)
                        _CalendarHeaderNextIcon = value
                    End Set
                End Property

                ''' <summary>
                ''' Mirrors the next-icon property with the same DPI tag and the following ordinal,
                ''' so the two header icons stay adjacent in ordering.
                ''' </summary>
                <Ordinal(5), ID("{259A90B9-412A-404A-8B1C-63BCB0B6B9C7}"), Caption("Calendar Header Previous Icon"), Tag("DPI"), Access(AccessLevel.Public)>
                Public Property CalendarHeaderPreviousIcon As ImageProperty
                    Get
                        Return _CalendarHeaderPreviousIcon
                    End Get
                    Set(value As ImageProperty)
                        _CalendarHeaderPreviousIcon = value
                    End Set
                End Property

                <Ordinal(6), ID("{1CE1A8AA-FE8A-4B73-9CA6-B491F57113DF}"), Caption("Calendar Weekday Font"), Access(AccessLevel.Public)>
                Public Property CalendarWeekdayFont As FontProperty
                    Get
                        Return _CalendarWeekdayFont
                    End Get
                    Set(value As FontProperty)
                        _CalendarWeekdayFont = value
                    End Set
                End Property

                <Ordinal(7), ID("{5E6A46B1-F076-4E11-B889-012D5A5C4EA5}"), Caption("Calendar Weekday Color"), Access(AccessLevel.Public)>
                Public Property CalendarWeekdayColor As ColorProperty
                    Get
                        Return _CalendarWeekdayColor
                    End Get
                    Set(value As ColorProperty)
                        _CalendarWeekdayColor = value
                    End Set
                End Property

                <Ordinal(8), ID("{44CA7361-53E6-43FF-8CE2-86DAA6A37DE0}"), Caption("Calendar Title Font"), Access(AccessLevel.Public)>
                Public Property CalendarTitleFont As FontProperty
                    Get
                        Return _CalendarTitleFont
                    End Get
                    Set(value As FontProperty)
                        _CalendarTitleFont = value
                    End Set
                End Property

                <Ordinal(9), ID("{FE4D17DC-1B64-4820-B5B0-19AEBC820A0A}"), Caption("Calendar Title Default Color"), Access(AccessLevel.Public)>
                Public Property CalendarTitleDefaultColor As ColorProperty
                    Get
                        Return _CalendarTitleDefaultColor
                    End Get
                    Set(value As ColorProperty)
                        _CalendarTitleDefaultColor = value
                    End Set
                End Property

                <Ordinal(10), ID("{EAAB2B5E-2BF5-4DED-9DC1-B2CE9B5082EE}"), Caption("Calendar Title Today Color"), Access(AccessLevel.Public)>
                Public Property CalendarTitleTodayColor As ColorProperty
                    Get
                        Return _CalendarTitleTodayColor
                    End Get
                    Set(value As ColorProperty)
                        _CalendarTitleTodayColor = value
                    End Set
                End Property

                <Ordinal(11), ID("{3A09B2D9-A8F4-4165-B828-F9179F72035F}"), Caption("Calendar Selection Background Color"), Access(AccessLevel.Public)>
                Public Property CalendarSelectionBackgroundColor As ColorProperty
                    Get
                        Return _CalendarSelectionBackgroundColor
                    End Get
                    Set(value As ColorProperty)
                        _CalendarSelectionBackgroundColor = value
                    End Set
                End Property

                <Ordinal(12), ID("{15074E3F-C172-429F-8E3A-B65AF2929872}"), Caption("Calendar Selection Foreground Color"), Access(AccessLevel.Public)>
                Public Property CalendarSelectionForegroundColor As ColorProperty
                    Get
                        Return _CalendarSelectionForegroundColor
                    End Get
                    Set(value As ColorProperty)
                        _CalendarSelectionForegroundColor = value
                    End Set
                End Property

            End Class

            ''' <summary>
            ''' Unlike the calendar node, this class uses auto-properties with New initializers, so
            ''' each instance creates its own StringProperty objects. The first constructor argument
            ''' holds the default text, here the plain phone type names.
            ''' </summary>
            Public Class ViewSettingsGeneralTypeListNode
                Inherits MetaStoreContainer

                ' phone type list
                <Ordinal(1), ID("{84360193-A093-49E8-ABB5-4F91B19D9ED6}"), Caption("Phone Type Principal Caption"), Access(AccessLevel.Public)>
                Public Property PhoneTypePrincipalCaption As New StringProperty("Principal", Nothing, False)
                ''' <summary>
                ''' Ordinals restart at 1 in this class, so numbering is kept per container rather
                ''' than across the whole settings tree.
                ''' </summary>
                <Ordinal(2), ID("{23ADD17C-E2B8-4E6C-B034-C159EE938EF0}"), Caption("Phone Type Home Caption"), Access(AccessLevel.Public)>
                Public Property PhoneTypeHomeCaption As New StringProperty("Home", Nothing, False)
                <Ordinal(3), ID("{3470F8F0-F09D-4CB0-BE0B-1F6D13110D27}"), Caption("Phone Type Mobile Caption"), Access(AccessLevel.Public)>
                Public Property PhoneTypeMobileCaption As New StringProperty("Mobile", Nothing, False)
                <Ordinal(4), ID("{B5D0483D-9CA7-425E-958E-DBEEC7805BAE}"), Caption("Phone Type Business Caption"), Access(AccessLevel.Public)>
                Public Property PhoneTypeBusinessCaption As New StringProperty("Business", Nothing, False)
                <Ordinal(5), ID("{7C9BF8BF-664A-4217-AA0E-3E23504F5259}"), Caption("Phone Type Other Caption"), Access(AccessLevel.Public)>
                Public Property PhoneTypeOtherCaption As New StringProperty("Other", Nothing, False)

            End Class

            ''' <summary>
            ''' Holds short captions for in-progress activities. Ordinals run from 1 to 7, and every
            ''' default text ends in an ellipsis.
            ''' </summary>
            Public Class ViewSettingsGeneralWaitMessageNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Each caption is an independent StringProperty instance created per node, so
                ''' changing one node's text does not touch another node's.
                ''' </summary>
                <Ordinal(1), ID("{7A9F33A6-4695-4F7A-8BA2-16E12D5680AE}"), Caption("Checking Activity Caption"), Access(AccessLevel.Public)>
                Public Property CheckingActivityCaption As New StringProperty("Checking...", Nothing, False)

                <Ordinal(2), ID("{1373ABD4-15FB-4D20-B56B-0AE771596F6E}"), Caption("Loading Activity Caption"), Access(AccessLevel.Public)>
                Public Property LoadingActivityCaption As New StringProperty("Loading...", Nothing, False)

                <Ordinal(3), ID("{E215EB1F-34F9-4E3E-AA71-0FDF4093CE87}"), Caption("Saving Activity Caption"), Access(AccessLevel.Public)>
                Public Property SavingActivityCaption As New StringProperty("Saving...", Nothing, False)

                <Ordinal(4), ID("{404C50D1-7312-4F18-83AD-8D0066B03C4C}"), Caption("Login Activity Caption"), Access(AccessLevel.Public)>
                Public Property LoginActivityCaption As New StringProperty("Login...", Nothing, False)

                <Ordinal(5), ID("{A777F301-CF24-4F69-9E24-162A9F0F1E2D}"), Caption("Logout Activity Caption"), Access(AccessLevel.Public)>
                Public Property LogoutActivityCaption As New StringProperty("Logout...", Nothing, False)

                <Ordinal(6), ID("{D81AAE03-BE1E-48EE-8B23-B16C526007D4}"), Caption("Validating Activity Caption"), Access(AccessLevel.Public)>
                Public Property ValidatingActivityCaption As New StringProperty("Validating...", Nothing, False)

                <Ordinal(7), ID("{27B45B05-93C1-4B34-B8BA-5A509C1376D7}"), Caption("Finding Location Activity Caption"), Access(AccessLevel.Public)>
                Public Property FindingLocationActivityCaption As New StringProperty("Finding your current location ...", Nothing, False)

            End Class

            Partial Public Class ViewSettingsGeneralAlertErrorNode
                Inherits MetaStoreContainer

                ' alert error messages
                <Ordinal(1), ID("{4E9F4925-4037-4EFB-B5B1-220D227B3A19}"), Caption("Offline Alert Title"), Access(AccessLevel.Public)>
                Public Property OfflineAlertTitle As New StringProperty("Looks Like You're Offline!", Nothing, False)
                ''' <summary>
                ''' The offline title and message are separate properties, so the heading and the
                ''' body text can be changed independently.
                ''' </summary>
                <Ordinal(2), ID("{931B02EA-7E48-40C5-B814-EDF06DC8317F}"), Caption("Offline Alert Message"), Access(AccessLevel.Public)>
                Public Property OfflineAlertMessage As New StringProperty("It appears you don't have an internet connection. Please go online to continue.", Nothing, False)

                <Ordinal(3), ID("{FF7C044A-16A2-4AA5-8CCB-8F1E65770DB0}"), Caption("Error Title"), Access(AccessLevel.Public)>
                Public Property ErrorTitle As New StringProperty("Oops!", Nothing, False)
                ''' <summary>
                ''' This and the three properties above are the only alert texts set by
                ''' initializers; the remaining defaults for this class are assigned in the
                ''' constructor below.
                ''' </summary>
                <Ordinal(4), ID("{29EDFD79-B8B3-40C2-A679-A4EDDDDC48C5}"), Caption("Address Undefined Error"), Access(AccessLevel.Public)>
                Public Property AddressUndefinedError As New StringProperty("No address defined", Nothing, False)

                ''' <summary>
                ''' In VB, property initializers run after the base constructor call and before this
                ''' body, so the four declared texts are already set when the defaults below are
                ''' assigned. Each assignment creates a new property object, so no two instances
                ''' share one.
                ''' </summary>
                Public Sub New()
                    AddressUnresolvedError = New StringProperty("We could not resolve your address. Please manually enter the complete address.", Nothing, False)
                    ' In this interpolated string, {{0}} yields a literal {0} placeholder and
                    ' ControlChars.Lf yields a line feed. The stored text therefore reads "...This
                    ' address is missing:{0}", then a new line, then "Do you want to continue?".
                    ' Whatever later fills {0} lands right after the colon, with no space.
                    AddressIncorrectError = New StringProperty($"Complete address information is required for accurate navigation. This address is missing:{{0}}{ControlChars.Lf}Do you want to continue?", Nothing, False)
                    CallFailedError = New StringProperty("The device cannot complete the call", Nothing, False)
                    MapOpenError = New StringProperty("The device cannot open the map", Nothing, False)
                    ' The string is not interpolated, so the single-brace {0} is stored unchanged,
                    ' giving the same placeholder form as AddressIncorrectError.
                    NetworkConnectError = New StringProperty("Failed to connect to {0}. Please check the device’s network connection.", Nothing, False)
                    SendMailError = New StringProperty("The device cannot send the email", Nothing, False)
                    SiteOpenError = New StringProperty("The device cannot open the website", Nothing, False)
                    ValidateEmailError = New StringProperty("Sorry, but the email address is invalid. Please enter a valid email address.", Nothing, False)
                    ' Line feeds break this default into short lines. The doubled ControlChars.Lf
                    ' after "exists." leaves one blank line before the reset-password sentence,
                    ' giving six lines in all: five with text and one empty.
                    CheckEmailError = New StringProperty($"It looks like you are already a{ControlChars.Lf}customer and your email already{ControlChars.Lf}exists.{ControlChars.Lf}{ControlChars.Lf}To login please reset your password{ControlChars.Lf}using the reset password link.", Nothing, False)
                    CheckMobilePhoneNumberError = New StringProperty("Sorry, but the mobile phone number is invalid. Please enter a valid phone number or change your phone type if you are not using a mobile number.", Nothing, False)
                    LoginError = New StringProperty("Login Failed", Nothing, False)
                    ' Two image defaults sit among the text defaults. Both use path-like keys
                    ' under General with a backslash separator and pass the same two numeric
                    ' arguments.
                    SuccessIcon = New ImageProperty("General\Success", 0, 0)
                    FailureIcon = New ImageProperty("General\Failure", 0, 0)
                    ' Plain texts without placeholders or line breaks, shown as written.
                    FeatureNotImplementedError = New StringProperty("Sorry, but this feature has not yet been implemented!", Nothing, False)
                    StoreClosedError = New StringProperty("Sorry, but this store is currently closed", Nothing, False)
                    ' The camera, location, calendar and reminder errors share one pattern: they
                    ' state that the feature is unavailable, then point to the matching permission
                    ' setting, so a new permission error should follow the same wording.
                    CameraNotAvailableError = New StringProperty("Sorry, but camera not available. Please check your camera permissions settings.", Nothing, False)
                    LocationNotAvailableError = New StringProperty("Sorry, but your location is currently unavailable. Please check your Location Services permissions settings.", Nothing, False)
                    CalendarNotAvailableError = New StringProperty("Sorry, but Calendar not available. Please check your Calendar permissions settings.", Nothing, False)
                    ReminderNotAvailableError = New StringProperty("Sorry, but Reminders not available. Please check your Reminders permissions settings.", Nothing, False)
                End Sub

            End Class

        End Class

    End Class

End Class
End Namespace
