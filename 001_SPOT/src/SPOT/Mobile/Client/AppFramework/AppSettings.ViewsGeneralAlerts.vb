' Defines the alert settings nodes nested under
' AppSettings.ViewSettingsNode.ViewSettingsGeneralNode. The error node holds nineteen settings:
' seventeen message strings and two icons. The appearance node holds an alert's colours, widths
' and fonts. The validation error node is empty. Each node derives from MetaStoreContainer and
' exposes its settings as plain properties over private backing fields, each marked with Ordinal,
' ID, Caption and Access attributes. The getters and setters do no checking, conversion or
' notification, so whatever a caller assigns, including Nothing, is exactly what later readers get
' back. The appearance node's constructor gives each of its nine properties a default, while the
' error node's fields have no initialisers.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework


    Partial Public Class AppSettings

        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode

            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsGeneralNode

                Inherits MetaStoreContainer

                Partial Public Class ViewSettingsGeneralAlertErrorNode

                    Inherits MetaStoreContainer

                    ''' <summary>
                    ''' These backing fields have no initialisers, so each one reads as Nothing
                    ''' until its setter has run. Seventeen hold StringProperty values and two, the
                    ''' icons, hold ImageProperty values.
                    ''' </summary>
                    Private _AddressUnresolvedError As StringProperty
                    Private _AddressIncorrectError As StringProperty
                    Private _CallFailedError As StringProperty
                    Private _MapOpenError As StringProperty
                    Private _NetworkConnectError As StringProperty
                    Private _SendMailError As StringProperty
                    Private _SiteOpenError As StringProperty
                    Private _ValidateEmailError As StringProperty
                    Private _CheckEmailError As StringProperty
                    Private _CheckMobilePhoneNumberError As StringProperty
                    Private _LoginError As StringProperty
                    ''' <summary>
                    ''' The two icon fields sit in the middle of the string fields, in the same
                    ''' order as their properties' ordinals. Keeping field order aligned with
                    ''' ordinal order makes it easier to see where a new setting belongs.
                    ''' </summary>
                    Private _SuccessIcon As ImageProperty
                    Private _FailureIcon As ImageProperty
                    Private _FeatureNotImplementedError As StringProperty
                    Private _StoreClosedError As StringProperty
                    Private _CameraNotAvailableError As StringProperty
                    Private _LocationNotAvailableError As StringProperty
                    Private _CalendarNotAvailableError As StringProperty
                    Private _ReminderNotAvailableError As StringProperty

                    ''' <summary>
                    ''' Ordinals in this class run from 5 for this property to 23 for
                    ''' ReminderNotAvailableError, rising by exactly one per property with no gaps.
                    ''' A new property appended at the end would take 24. Every ID GUID in this file
                    ''' is distinct, so a new property needs a freshly generated GUID rather than a
                    ''' copied one.
                    ''' </summary>
                    <Ordinal(5)> <ID("{288E4B43-86FB-4AB0-92CC-B9F3C82B2D04}")> <Caption("Address Unresolved Error")> <Access(AccessLevel.Public)> _
                    Public Property AddressUnresolvedError As StringProperty
                        Get
                            ' Returns the field exactly as stored, with no fallback value, so
                            ' callers must handle Nothing when no setter has been called yet.
                            Return _AddressUnresolvedError
                        End Get
                        Set(value As StringProperty)
                            ' Stores the value without validation; assigning Nothing is accepted
                            ' and simply clears the setting.
                            _AddressUnresolvedError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 6 follows directly after AddressUnresolvedError's 5; the Caption
                    ''' text is the property name split into words, the same pattern every property
                    ''' here follows.
                    ''' </summary>
                    <Ordinal(6)> <ID("{863EB3A7-FDDC-48D3-88C4-FFE8C9E8A2B2}")> <Caption("Address Incorrect Error")> <Access(AccessLevel.Public)> _
                    Public Property AddressIncorrectError As StringProperty
                        Get
                            Return _AddressIncorrectError
                        End Get
                        Set(value As StringProperty)
                            _AddressIncorrectError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Same plain accessor shape as the properties above; only the type, ordinal,
                    ''' ID and caption differ between them.
                    ''' </summary>
                    <Ordinal(7)> <ID("{D2D9AD5F-107F-4DD6-902D-7ED28A617C65}")> <Caption("Call Failed Error")> <Access(AccessLevel.Public)> _
                    Public Property CallFailedError As StringProperty
                        Get
                            Return _CallFailedError
                        End Get
                        Set(value As StringProperty)
                            _CallFailedError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 8; the ordinals keep rising in the same order the fields are
                    ''' declared.
                    ''' </summary>
                    <Ordinal(8)> <ID("{46847137-F239-47EB-8157-E348CA9F1885}")> <Caption("Map Open Error")> <Access(AccessLevel.Public)> _
                    Public Property MapOpenError As StringProperty
                        Get
                            Return _MapOpenError
                        End Get
                        Set(value As StringProperty)
                            _MapOpenError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 9; like its neighbours, this setting carries no default value of its
                    ''' own.
                    ''' </summary>
                    <Ordinal(9)> <ID("{7E178A88-668B-43DC-99D7-83305BB6A5B8}")> <Caption("Network Connect Error")> <Access(AccessLevel.Public)> _
                    Public Property NetworkConnectError As StringProperty
                        Get
                            Return _NetworkConnectError
                        End Get
                        Set(value As StringProperty)
                            _NetworkConnectError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 10; the getter and setter pair touch only _SendMailError and no
                    ''' other state.
                    ''' </summary>
                    <Ordinal(10)> <ID("{3A9F4989-A734-4E0A-A8AE-D094E8A8D5A8}")> <Caption("Send Mail Error")> <Access(AccessLevel.Public)> _
                    Public Property SendMailError As StringProperty
                        Get
                            Return _SendMailError
                        End Get
                        Set(value As StringProperty)
                            _SendMailError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 11; as with every string setting here, there is no Tag attribute,
                    ''' unlike the two icons.
                    ''' </summary>
                    <Ordinal(11)> <ID("{0F50A144-4D6B-4E8B-82A4-4842EF1A4F6D}")> <Caption("Site Open Error")> <Access(AccessLevel.Public)> _
                    Public Property SiteOpenError As StringProperty
                        Get
                            Return _SiteOpenError
                        End Get
                        Set(value As StringProperty)
                            _SiteOpenError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 12. This setting is independent of CheckEmailError below, since each
                    ''' property has its own field and setting one never changes the other.
                    ''' </summary>
                    <Ordinal(12)> <ID("{B4451F07-C068-41DA-B719-8207917BC36F}")> <Caption("Validate Email Error")> <Access(AccessLevel.Public)> _
                    Public Property ValidateEmailError As StringProperty
                        Get
                            Return _ValidateEmailError
                        End Get
                        Set(value As StringProperty)
                            _ValidateEmailError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 13; it shares no field with ValidateEmailError above.
                    ''' </summary>
                    <Ordinal(13)> <ID("{1B518CA7-0234-4C2F-AE91-81581A0AC528}")> <Caption("Check Email Error")> <Access(AccessLevel.Public)> _
                    Public Property CheckEmailError As StringProperty
                        Get
                            Return _CheckEmailError
                        End Get
                        Set(value As StringProperty)
                            _CheckEmailError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 14; the caption spells out every word of the property name.
                    ''' </summary>
                    <Ordinal(14)> <ID("{DDE8A452-90FD-4E7B-8F85-D9C487CAA9EF}")> <Caption("Check Mobile Phone Number Error")> <Access(AccessLevel.Public)> _
                    Public Property CheckMobilePhoneNumberError As StringProperty
                        Get
                            Return _CheckMobilePhoneNumberError
                        End Get
                        Set(value As StringProperty)
                            _CheckMobilePhoneNumberError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 15 is the last string setting before the two icons take 16 and 17.
                    ''' </summary>
                    <Ordinal(15)> <ID("{CA62E9C9-98CE-4A21-BA51-2F8B5CD1AEB2}")> <Caption("Login Error")> <Access(AccessLevel.Public)> _
                    Public Property LoginError As StringProperty
                        Get
                            Return _LoginError
                        End Get
                        Set(value As StringProperty)
                            _LoginError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' SuccessIcon and FailureIcon are the only properties in this file typed as
                    ''' ImageProperty and the only ones that carry Tag("DPI"). A new image setting
                    ''' added beside them would follow the same attribute pattern.
                    ''' </summary>
                    <Ordinal(16)> <ID("{45BE6749-76AF-4E8C-BD8B-8642C3BEE655}")> <Caption("Success Icon")> <Tag("DPI")> <Access(AccessLevel.Public)> _
                    Public Property SuccessIcon As ImageProperty
                        Get
                            ' Returns the stored ImageProperty, or Nothing if no icon has been
                            ' assigned.
                            Return _SuccessIcon
                        End Get
                        Set(value As ImageProperty)
                            ' Stores the image setting as given, with no check on its content.
                            _SuccessIcon = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 17 places FailureIcon right after SuccessIcon; it carries the same
                    ''' Tag("DPI") attribute.
                    ''' </summary>
                    <Ordinal(17)> <ID("{2849FF63-3FA9-4F57-97F5-750A9EDEE63F}")> <Caption("Failure Icon")> <Tag("DPI")> <Access(AccessLevel.Public)> _
                    Public Property FailureIcon As ImageProperty
                        Get
                            Return _FailureIcon
                        End Get
                        Set(value As ImageProperty)
                            _FailureIcon = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' The string settings resume at ordinal 18, so ordinal order mixes strings and
                    ''' images rather than grouping them by type.
                    ''' </summary>
                    <Ordinal(18)> <ID("{E1984C02-51AD-421A-97C4-0ADE9E0E4634}")> <Caption("Feature Not Implemented Error")> <Access(AccessLevel.Public)> _
                    Public Property FeatureNotImplementedError As StringProperty
                        Get
                            Return _FeatureNotImplementedError
                        End Get
                        Set(value As StringProperty)
                            _FeatureNotImplementedError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 19; a plain accessor pair like the rest.
                    ''' </summary>
                    <Ordinal(19)> <ID("{CF2DB87C-B608-42C7-98AD-04EF96EF8B41}")> <Caption("Store Closed Error")> <Access(AccessLevel.Public)> _
                    Public Property StoreClosedError As StringProperty
                        Get
                            Return _StoreClosedError
                        End Get
                        Set(value As StringProperty)
                            _StoreClosedError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 20 begins a run of four "not available" settings that keeps going
                    ''' through ordinal 23.
                    ''' </summary>
                    <Ordinal(20)> <ID("{06FB1082-E223-4D2E-8706-8FB01392CF68}")> <Caption("Camera Not Available Error")> <Access(AccessLevel.Public)> _
                    Public Property CameraNotAvailableError As StringProperty
                        Get
                            Return _CameraNotAvailableError
                        End Get
                        Set(value As StringProperty)
                            _CameraNotAvailableError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 21; this setting is independent of the camera, calendar and reminder
                    ''' settings around it.
                    ''' </summary>
                    <Ordinal(21)> <ID("{8F9A6894-8F1C-4D94-9656-D229B5ED805C}")> <Caption("Location Not Available Error")> <Access(AccessLevel.Public)> _
                    Public Property LocationNotAvailableError As StringProperty
                        Get
                            Return _LocationNotAvailableError
                        End Get
                        Set(value As StringProperty)
                            _LocationNotAvailableError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 22; same accessor shape as its neighbours.
                    ''' </summary>
                    <Ordinal(22)> <ID("{AFB00996-B2EC-4B31-AF61-809A0874D827}")> <Caption("Calendar Not Available Error")> <Access(AccessLevel.Public)> _
                    Public Property CalendarNotAvailableError As StringProperty
                        Get
                            Return _CalendarNotAvailableError
                        End Get
                        Set(value As StringProperty)
                            _CalendarNotAvailableError = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 23 is the highest in this class, so it marks where the next appended
                    ''' ordinal would start.
                    ''' </summary>
                    <Ordinal(23)> <ID("{7411E8F8-ACC7-4102-879B-3761A582E227}")> <Caption("Reminder Not Available Error")> <Access(AccessLevel.Public)> _
                    Public Property ReminderNotAvailableError As StringProperty
                        Get
                            Return _ReminderNotAvailableError
                        End Get
                        Set(value As StringProperty)
                            _ReminderNotAvailableError = value
                        End Set
                    End Property

                End Class

                ''' <summary>
                ''' Unlike its sibling nodes, this class is not declared Partial. Its constructor
                ''' gives every one of its nine settings an initial value, so none of them reads as
                ''' Nothing right after construction.
                ''' </summary>
                Public Class ViewSettingsGeneralAlertAppearanceNode

                    Inherits MetaStoreContainer

                    ''' <summary>
                    ''' Defaults are assigned through the public properties rather than the fields.
                    ''' The setters only store the value, so the result is the same today, but any
                    ''' logic later added to a setter will also run during construction.
                    ''' </summary>
                    Public Sub New()
                        ' The background colour default comes from a named DALTETECColor member.
                        ' The "" and False arguments are the same in every ColorProperty and
                        ' FontProperty created here.
                        AlertBackgroundColor = New ColorProperty(DALTETECColor.White, "", False)
                        ' The border colour shares its DALTETECColor.DarkGray default with
                        ' AlertMessageColor below; the two are separate objects and can be changed
                        ' independently.
                        AlertBorderColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                        ' The border width starts at 0.0. The literal is written as a Double,
                        ' which matches DoubleProperty.
                        AlertBorderWidth = New DoubleProperty(0.0)
                        ' Title and message fonts take their defaults from DALTETECFonts entries:
                        ' ViewTitle for the title and FieldText for the message.
                        AlertTitleFont = New FontProperty(DALTETECFonts.ViewTitle, "", False)
                        ' The title colour default uses a named member, unlike the separator
                        ' colour, which is built from a numeric literal.
                        AlertTitleColor = New ColorProperty(DALTETECColor.DarkBlue, "", False)
                        ' This colour is made by casting a hexadecimal integer literal to DALTETECColor
                        ' instead of naming a member. Keep the &H prefix when editing it, or the
                        ' digits are read as decimal.
                        AlertSeparatorColor = New ColorProperty(CType(&HB2B2B2, DALTETECColor), "", False)
                        ' The separator width defaults to 0.5, a fractional value, which is why
                        ' widths are stored as DoubleProperty rather than as an integer type.
                        AlertSeparatorWidth = New DoubleProperty(0.5)
                        ' The message font default is DALTETECFonts.FieldText, a different entry
                        ' from the title's ViewTitle.
                        AlertMessageFont = New FontProperty(DALTETECFonts.FieldText, "", False)
                        ' The message colour default is the same DarkGray member used for the
                        ' border colour.
                        AlertMessageColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                    End Sub

                    ''' <summary>
                    ''' These backing fields are declared after the constructor. Because they have
                    ''' no initialisers, their position makes no difference, and the constructor's
                    ''' assignments are the only starting values.
                    ''' </summary>
                    Private _AlertBackgroundColor As ColorProperty
                    Private _AlertBorderColor As ColorProperty
                    Private _AlertBorderWidth As DoubleProperty
                    Private _AlertTitleFont As FontProperty
                    Private _AlertTitleColor As ColorProperty
                    Private _AlertSeparatorColor As ColorProperty
                    Private _AlertSeparatorWidth As DoubleProperty
                    Private _AlertMessageFont As FontProperty
                    Private _AlertMessageColor As ColorProperty

                    ''' <summary>
                    ''' Ordinals in this class run from 1 to 9, in the same order as the
                    ''' constructor's assignments and the field declarations.
                    ''' </summary>
                    <Ordinal(1)> <ID("{5000E009-F997-4AC4-9F2D-774214EC00D4}")> <Caption("Alert Background Color")> <Access(AccessLevel.Public)> _
                    Public Property AlertBackgroundColor As ColorProperty
                        Get
                            ' Right after construction this returns the White default; afterwards
                            ' it returns whatever was last assigned.
                            Return _AlertBackgroundColor
                        End Get
                        Set(value As ColorProperty)
                            ' Replaces the whole ColorProperty; nothing stops the value being set
                            ' to Nothing after construction.
                            _AlertBackgroundColor = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 2; the DarkGray default comes from the constructor, not from this
                    ''' property.
                    ''' </summary>
                    <Ordinal(2)> <ID("{1D236FAF-4334-489D-A4D3-E59451B2310A}")> <Caption("Alert Border Color")> <Access(AccessLevel.Public)> _
                    Public Property AlertBorderColor As ColorProperty
                        Get
                            Return _AlertBorderColor
                        End Get
                        Set(value As ColorProperty)
                            _AlertBorderColor = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 3; widths use DoubleProperty, while colours use ColorProperty.
                    ''' </summary>
                    <Ordinal(3)> <ID("{E874E91C-32CE-4AF3-85C9-1845E3E27540}")> <Caption("Alert Border Width")> <Access(AccessLevel.Public)> _
                    Public Property AlertBorderWidth As DoubleProperty
                        Get
                            Return _AlertBorderWidth
                        End Get
                        Set(value As DoubleProperty)
                            _AlertBorderWidth = value
                        End Set
                    End Property


                    ''' <summary>
                    ''' Font settings are typed as FontProperty. Their defaults come from the
                    ''' DALTETECFonts entries used in the constructor, not from anything in this
                    ''' property.
                    ''' </summary>
                    <Ordinal(4)> <ID("{C195A187-6E94-45E3-8184-5595BE7501CD}")> <Caption("Alert Title Font")> <Access(AccessLevel.Public)> _
                    Public Property AlertTitleFont As FontProperty
                        Get
                            ' Returns the current FontProperty, which after construction is the
                            ' ViewTitle default until it is replaced.
                            Return _AlertTitleFont
                        End Get
                        Set(value As FontProperty)
                            ' Stores the font setting without checking it.
                            _AlertTitleFont = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 5; the DarkBlue default is set in the constructor.
                    ''' </summary>
                    <Ordinal(5)> <ID("{EBA4FF4E-AF1B-4EDD-8D98-BA739BAFD408}")> <Caption("Alert Title Color")> <Access(AccessLevel.Public)> _
                    Public Property AlertTitleColor As ColorProperty
                        Get
                            Return _AlertTitleColor
                        End Get
                        Set(value As ColorProperty)
                            _AlertTitleColor = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 6; its default is the only one in the constructor built by casting a
                    ''' number instead of naming a colour member.
                    ''' </summary>
                    <Ordinal(6)> <ID("{12BAD943-5AA4-42FF-B419-C99DC3B8D519}")> <Caption("Alert Separator Color")> <Access(AccessLevel.Public)> _
                    Public Property AlertSeparatorColor As ColorProperty
                        Get
                            Return _AlertSeparatorColor
                        End Get
                        Set(value As ColorProperty)
                            _AlertSeparatorColor = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 7; the default is 0.5, not the 0.0 used for the border width.
                    ''' </summary>
                    <Ordinal(7)> <ID("{E8B675C9-A66B-4E46-885E-61EF3F8AE207}")> <Caption("Alert Separator Width")> <Access(AccessLevel.Public)> _
                    Public Property AlertSeparatorWidth As DoubleProperty
                        Get
                            Return _AlertSeparatorWidth
                        End Get
                        Set(value As DoubleProperty)
                            _AlertSeparatorWidth = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 8; the FieldText font default is applied in the constructor.
                    ''' </summary>
                    <Ordinal(8)> <ID("{776112D3-8C62-4884-B879-22630BD8D50B}")> <Caption("Alert Message Font")> <Access(AccessLevel.Public)> _
                    Public Property AlertMessageFont As FontProperty
                        Get
                            Return _AlertMessageFont
                        End Get
                        Set(value As FontProperty)
                            _AlertMessageFont = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Ordinal 9 is the last in this class; a new appearance setting would take 10
                    ''' and should also get a default in the constructor.
                    ''' </summary>
                    <Ordinal(9)> <ID("{AEFFAB5A-BA4A-43CB-8622-17BBA3B46FD8}")> <Caption("Alert Message Color")> <Access(AccessLevel.Public)> _
                    Public Property AlertMessageColor As ColorProperty
                        Get
                            ' Returns the DarkGray default until a caller replaces it.
                            Return _AlertMessageColor
                        End Get
                        Set(value As ColorProperty)
                            ' Stores the new colour setting as given.
                            _AlertMessageColor = value
                        End Set
                    End Property

                End Class

                Partial Public Class ViewSettingsGeneralValidationErrorNode

                    Inherits MetaStoreContainer

                End Class

            End Class

        End Class

    End Class

End Namespace
