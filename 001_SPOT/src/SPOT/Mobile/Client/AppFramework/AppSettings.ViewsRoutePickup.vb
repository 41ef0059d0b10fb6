' Holds the default user-facing text, image resource paths and on/off flags for a route pickup and
' delivery screen. It is nested three levels deep as AppSettings, then ViewSettingsNode, then
' ViewSettingsRoutePickupNode, and each level inherits MetaStoreContainer. The constructor wraps
' every default in a StringProperty, MultiLineStringProperty, ImageProperty or BooleanProperty
' object. Each declared property is tagged with metadata attributes: Ordinal, ID, Caption and
' AccessAttribute, plus Tag on the image properties. The ordinals run consecutively from 1 to 25
' in declaration order.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsRoutePickupNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Assigns a default to each setting so that a newly built node never exposes an
                ''' unset wrapper for these settings. All 25 properties declared below with an
                ''' Ordinal attribute are assigned here, in the same order as their ordinals. Most
                ''' string defaults are passed as the first constructor argument, followed by
                ''' Nothing and False.
                ''' </summary>
                Public Sub New()
                    ' The screen has paired pickup and delivery variants, so most titles, captions
                    ' and messages below come in two versions.
                    ViewTitle = New StringProperty("Route Pickup Request", Nothing, False)
                    ViewDeliveryTitle = New StringProperty("Route Delivery Request", Nothing, False)
                    TableHeaderPickup = New StringProperty("Pickup", Nothing, False)
                    TableHeaderDelivery = New StringProperty("Delivery", Nothing, False)
                    ' Image defaults are relative resource paths that use backslash separators.
                    ' The four table-entry icons all sit under the RoutePickup folder.
                    TableEntryUncheckedIcon = New ImageProperty("RoutePickup\CircleUnchecked", 0, 0)
                    TableEntryCheckedIcon = New ImageProperty("RoutePickup\CircleChecked", 0, 0)
                    TableEntryEnRouteIcon = New ImageProperty("RoutePickup\EnRoute", 0, 0)
                    TableEntryDateIcon = New ImageProperty("RoutePickup\Calendar", 0, 0)
                    ' Read as a .NET custom date format, this gives the abbreviated day name, the
                    ' abbreviated month and a two-digit day. Under an English culture, Tuesday 5
                    ' March formats as "Tue Mar 05".
                    TableEntryDateFormat = New StringProperty("ddd MMM dd", Nothing, False)
                    TableEntryTimeIcon = New ImageProperty("RoutePickup\Clock", 0, 0)
                    ' Read as a .NET custom format, "h" is the 12-hour hour without a leading
                    ' zero, "mm" is two-digit minutes and "t" is only the first character of the
                    ' AM/PM designator. So 14:30 formats as "2:30P" under an English culture, with
                    ' no space before the designator.
                    TableEntryTimeFormat = New StringProperty("h:mmt", Nothing, False)
                    ' The spaces on both sides of the dash are part of the value.
                    TableEntryTimeSeparator = New StringProperty(" - ", Nothing, False)
                    ' Held as free text rather than an enumeration, so nothing in this class
                    ' limits the accepted values.
                    TableEntryTimeCase = New StringProperty("Lower", Nothing, False)
                    ' The rounding value is stored as the text "15", not as a number, so any
                    ' reader has to parse it before doing arithmetic with it.
                    TableEntryTimeRounding = New StringProperty("15", Nothing, False)
                    TableEntrySubtitleAlreadyScheduled = New StringProperty("Already Scheduled", Nothing, False)
                    TableEntrySubtitleRegularlyScheduled = New StringProperty("Regularly Scheduled", Nothing, False)
                    TableEntrySubtitleServiceSuspended = New StringProperty("Service Suspended", Nothing, False)
                    ' Ends with a colon and no trailing space.
                    TableEntrySubtitleExpediteFee = New StringProperty("Expedite Fee:", Nothing, False)
                    ' The separator includes a trailing space, so two subtitles joined with it
                    ' read as "Already Scheduled, Service Suspended".
                    TableEntrySubtitleSeparator = New StringProperty(", ", Nothing, False)
                    SpecialInstructionsTitle = New StringProperty("Driver Instructions", Nothing, False)
                    SubmitButtonCaption = New StringProperty("REQUEST PICKUP", Nothing, False)
                    CancelButtonCaption = New StringProperty("CANCEL PICKUP", Nothing, False)
                    SubmitDeliveryButtonCaption = New StringProperty("REQUEST DELIVERY", Nothing, False)
                    CancelDeliveryButtonCaption = New StringProperty("CANCEL DELIVERY", Nothing, False)
                    OptionsButtonCaption = New StringProperty("No Pickup Today / Options", Nothing, False)
                    VacationButtonCaption = New StringProperty("SCHEDULE MY VACATION", Nothing, False)
                    DeliveryButtonCaption = New StringProperty("SCHEDULE DELIVERY", Nothing, False)
                    ' The response titles come in pickup and delivery pairs for both submit and
                    ' cancel, matching the four button captions above.
                    SubmitResponseTitle = New StringProperty("Schedule Route Pickup", Nothing, False)
                    CancelResponseTitle = New StringProperty("Cancel Route Pickup", Nothing, False)
                    SubmitDeliveryResponseTitle = New StringProperty("Schedule Route Delivery", Nothing, False)
                    CancelDeliveryResponseTitle = New StringProperty("Cancel Route Delivery", Nothing, False)
                    ' The three already-requested messages cover the pickup only, the delivery
                    ' only, and both visits together.
                    PickupAlreadyRequestedText = New StringProperty("The Pickup visit has already been requested", Nothing, False)
                    DeliveryAlreadyRequestedText = New StringProperty("The Delivery visit has already been requested", Nothing, False)
                    VisitsAlreadyRequestedText = New StringProperty("Both visits have already been requested", Nothing, False)
                    PickupAlreadyScheduledOnDateText = New StringProperty("A Pickup visit has already been scheduled for this date", Nothing, False)
                    DeliveryAlreadyScheduledOnDateText = New StringProperty("A Delivery visit has already been scheduled for this date", Nothing, False)
                    VisitScheduledText = New StringProperty("Your requested visits have been successfully scheduled", Nothing, False)
                    VisitNotScheduledText = New StringProperty("Your requested visits have not been successfully scheduled", Nothing, False)
                    ' The selection prompts likewise cover the pickup, the delivery, and both at
                    ' once.
                    SelectPickupVisitText = New StringProperty("Please select a 'Pickup' visit to process", Nothing, False)
                    SelectDeliveryVisitText = New StringProperty("Please select a 'Delivery' visit to process", Nothing, False)
                    SelectPickupAndDeliveryVisitText = New StringProperty("Please select both a 'Pickup' and a 'Delivery' visit", Nothing, False)
                    CannotCancelVehicleUnderwayText = New StringProperty("The route vehicle is en route, and this visit request may no longer be cancelled", Nothing, False)
                    VisitCancelledText = New StringProperty("Your visit cancellation was processed successfully", Nothing, False)
                    ' There are two separate credit-card messages: one for scheduling a pickup and
                    ' one for enabling delivery service.
                    CCOFIsRequiredToSchedulePickupText = New StringProperty("A credit card on File is required to Schedule Pickup", Nothing, False)
                    CCOFIsRequiredToDeliveryServiceText = New StringProperty("Please enter credit card information before you can enable delivery service.", Nothing, False)
                    RouteServiceScheduleTitle = New StringProperty("Schedule", Nothing, False)
                    RouteServiceSuspendTitle = New StringProperty("Suspend", Nothing, False)
                    ' String.Format puts a carriage return plus line feed between "suspend" and
                    ' "service". The prompt therefore shows as two lines, "Please select your
                    ' suspend" and "service date range", with no space at either side of the
                    ' break.
                    RouteServiceSuspendPrompt = New StringProperty(String.Format("Please select your suspend{0}service date range", vbCrLf), Nothing, False)
                    RouteServiceSuspendResponseTitle = New StringProperty("Suspend Route Service", Nothing, False)
                    RouteServiceSuspendedOnDateText = New StringProperty("Thank you. Your route service is now suspended for the specified dates", Nothing, False)
                    RoutePendingTitle = New StringProperty("Route Pending", Nothing, False)
                    RoutePendingText = New StringProperty("You have not yet been assigned a delivery route", Nothing, False)
                    EnableDeliveryTitle = New StringProperty("Enable Delivery Service", Nothing, False)
                    EnableDeliveryMessage = New StringProperty("Enable delivery service with the address presented below?", Nothing, False)
                    ' The requirement flag is stored as the text "Visible" rather than as a
                    ' BooleanProperty.
                    TermsAndConditionsRequirement = New StringProperty("Visible", Nothing, False)
                    TermsAndConditionsLinkText = New StringProperty("TERMS AND CONDITIONS", Nothing, False)
                    TermsAndConditionsTitle = New StringProperty("Terms and Conditions", Nothing, False)
                    TermsOfServiceCaption = New StringProperty("Terms of Service", Nothing, False)
                    TermsPrivacyPolicyCaption = New StringProperty("Privacy Policy", Nothing, False)
                    TermsHostGuaranteeCaption = New StringProperty("Host Guarantee Terms and Conditions", Nothing, False)
                    TermsOtherChargesText = New StringProperty("Other charges may apply to current pricing", Nothing, False)
                    TermsAgreementText = New StringProperty("I agree to the terms and conditions", Nothing, False)
                    ' The two checkbox images come from the General folder, not the RoutePickup
                    ' folder used by the table icons.
                    TermsAgreeButtonOff = New ImageProperty("General\CheckboxOff", 0, 0)
                    TermsAgreeButtonOn = New ImageProperty("General\CheckboxOn", 0, 0)
                    ' Unlike the other settings, these two use parameterless constructors, so
                    ' their starting content is whatever those constructors set and no default
                    ' text is given here.
                    TermsAndConditionsContentLink = New StringProperty()
                    TermsAndConditionsContentBody = New MultiLineStringProperty()
                    ' The four BooleanProperty defaults in this constructor differ only in their
                    ' first argument. This one passes True, while ShowCleaningInstructions,
                    ' AutoScheduleDelivery and PromptForStandby pass False.
                    AddToCalendarEnabled = New BooleanProperty(True, "", False)
                    AddToCalendarTitle = New StringProperty("Add to Calendar", Nothing, False)
                    CalendarEventTitle = New StringProperty("Pickup Visit", Nothing, False)
                    ShowCleaningInstructions = New BooleanProperty(False, "", False)
                    CleaningInstructionsTitle = New StringProperty("Cleaning Instructions", Nothing, False)
                    AutoScheduleDelivery = New BooleanProperty(False, "", False)
                    PromptForStandby = New BooleanProperty(False, "", False)
                    PromptForStandbyCaption = New StringProperty("Bag Ready?", Nothing, False)
                    ' Uses two bare line feeds rather than vbCrLf, which leaves one blank line
                    ' between the question and the note about early pickup.
                    PromptForStandbyText = New StringProperty(String.Format("Do you have your bag ready now?{0}{1}The driver may be able to pick it up early", vbLf, vbLf), Nothing, False)
                    ' The standby prompt offers three labelled choices: yes, no, and changing the
                    ' pickup day.
                    PromptForStandbyYesButtonText = New StringProperty("Yes - Put Bag Out Now", Nothing, False)
                    PromptForStandbyNoButtonText = New StringProperty("No - Wait Until Pickup Day", Nothing, False)
                    PromptForStandbyCancelButtonText = New StringProperty("Change Pickup Day", Nothing, False)
                End Sub

                ''' <summary>
                ''' The Ordinal values follow declaration order from 1 to 25 with no gaps, and every
                ''' ID GUID is distinct. A property added here keeps that pattern by taking the next
                ''' ordinal and a new ID. Caption supplies the readable label, and each property
                ''' declared here is marked with AccessLevel.Public.
                ''' </summary>
                <Ordinal(1)> <ID("{379E0EB6-DE68-4F35-8FA9-CF7F3D79922F}")> <Caption("View Title")> <AccessAttribute(AccessLevel.Public)> Public Property ViewTitle As StringProperty
                <Ordinal(2)> <ID("{D3D1BC6D-9E94-4C6F-A570-923F23147E3C}")> <Caption("View Delivery Title")> <AccessAttribute(AccessLevel.Public)> Public Property ViewDeliveryTitle As StringProperty
                <Ordinal(3)> <ID("{81A05122-ADA9-4381-A481-7F042DB01870}")> <Caption("Table Header Pickup")> <AccessAttribute(AccessLevel.Public)> Public Property TableHeaderPickup As StringProperty
                <Ordinal(4)> <ID("{0EF8E464-4474-425F-8808-CD1E7F4EDE6E}")> <Caption("Table Header Delivery")> <AccessAttribute(AccessLevel.Public)> Public Property TableHeaderDelivery As StringProperty

                ''' <summary>
                ''' Tag("DPI") appears on each ImageProperty in this list and on no StringProperty.
                ''' </summary>
                <Ordinal(5)> <ID("{452FE89F-A2D0-40BD-B9EF-253DDBB4FE14}")> <Caption("Table Entry Unchecked Icon")> <Tag("DPI")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryUncheckedIcon As ImageProperty
                <Ordinal(6)> <ID("{023D593D-86B7-4AE0-AD83-6E3601068270}")> <Caption("Table Entry Checked Icon")> <Tag("DPI")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryCheckedIcon As ImageProperty
                <Ordinal(7)> <ID("{19ECF5FA-4892-4857-9C54-E6C4A7AD9452}")> <Caption("Table Entry EnRoute Icon")> <Tag("DPI")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryEnRouteIcon As ImageProperty
                <Ordinal(8)> <ID("{F81E96ED-2B78-48FC-AE4A-9D77AD290C7C}")> <Caption("Table Entry Date Icon")> <Tag("DPI")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryDateIcon As ImageProperty
                ''' <summary>
                ''' The date format has ordinal 9 and sits between icon ordinals 8 and 10. Ordinals
                ''' therefore follow declaration order, not property type.
                ''' </summary>
                <Ordinal(9)> <ID("{BE12A69C-55B6-4D81-9892-9F55B84B4D4D}")> <Caption("Table Entry Date Format")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryDateFormat As StringProperty
                <Ordinal(10)> <ID("{DB0263F9-149E-4D04-8E0B-ADB4C504D9D3}")> <Caption("Table Entry Time Icon")> <Tag("DPI")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryTimeIcon As ImageProperty
                <Ordinal(11)> <ID("{E5B1B79F-0E4A-4619-A6EE-0B74BFA09B23}")> <Caption("Table Entry Time Format")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryTimeFormat As StringProperty
                <Ordinal(12)> <ID("{DEC3DE21-9888-4268-B532-5CF0FA3AD0D9}")> <Caption("Table Entry Time Separator")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryTimeSeparator As StringProperty
                <Ordinal(13)> <ID("{4932D8CE-D820-4709-93A9-2B708CD16CDF}")> <Caption("Table Entry Time Case")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryTimeCase As StringProperty
                <Ordinal(14)> <ID("{7FF5FBA5-42E8-469F-8741-5A0D631F930E}")> <Caption("Table Entry Time Rounding")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntryTimeRounding As StringProperty

                ''' <summary>
                ''' Ordinals 15 to 19 cover the subtitle texts and the separator that joins them.
                ''' </summary>
                <Ordinal(15)> <ID("{F76FA88C-4A44-4DD1-80F5-5CB84AC1A3FF}")> <Caption("Table Entry Subtitle Already Scheduled")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntrySubtitleAlreadyScheduled As StringProperty
                <Ordinal(16)> <ID("{88EA2A40-EB20-420A-85E1-603C46841B38}")> <Caption("Table Entry Subtitle Regularly Scheduled")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntrySubtitleRegularlyScheduled As StringProperty
                <Ordinal(17)> <ID("{112773E5-90C4-4B50-8328-4CDF9BADDC05}")> <Caption("Table Entry Subtitle Service Suspended")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntrySubtitleServiceSuspended As StringProperty
                <Ordinal(18)> <ID("{04718938-1DD3-4855-BDE3-B1E7E9F9CCBC}")> <Caption("Table Entry Subtitle Expedite Fee")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntrySubtitleExpediteFee As StringProperty
                <Ordinal(19)> <ID("{A4755E93-5B2B-476B-8D94-982F687EB0BE}")> <Caption("Table Entry Subtitle Separator")> <AccessAttribute(AccessLevel.Public)> Public Property TableEntrySubtitleSeparator As StringProperty
                <Ordinal(20)> <ID("{5CFFA640-22AD-4EA6-8AB6-4D3A03C4BF98}")> <Caption("Special Instructions Title")> <AccessAttribute(AccessLevel.Public)> Public Property SpecialInstructionsTitle As StringProperty
                ''' <summary>
                ''' Ordinals 21 to 25 are the button captions: submit and cancel for pickup, then
                ''' submit and cancel for delivery, then the options button.
                ''' </summary>
                <Ordinal(21)> <ID("{EF0CBE31-B3F3-416A-B5E5-644333DAFCEB}")> <Caption("Submit Button Caption")> <AccessAttribute(AccessLevel.Public)> Public Property SubmitButtonCaption As StringProperty
                <Ordinal(22)> <ID("{39A29F69-C043-452A-B37D-C6322AE640A1}")> <Caption("Cancel Button Caption")> <AccessAttribute(AccessLevel.Public)> Public Property CancelButtonCaption As StringProperty
                <Ordinal(23)> <ID("{D7F09082-A310-438E-94E5-998D93B7897B}")> <Caption("Submit Delivery Button Caption")> <AccessAttribute(AccessLevel.Public)> Public Property SubmitDeliveryButtonCaption As StringProperty
                <Ordinal(24)> <ID("{194377FD-E1EC-4768-A12A-7B344C7D2DE3}")> <Caption("Cancel Delivery Button Caption")> <AccessAttribute(AccessLevel.Public)> Public Property CancelDeliveryButtonCaption As StringProperty
                <Ordinal(25)> <ID("{0A183DA3-1F76-4735-ABB0-A01D7FB65F05}")> <Caption("Options Button Caption")> <AccessAttribute(AccessLevel.Public)> Public Property OptionsButtonCaption As StringProperty

            End Class

        End Class

    End Class

End Namespace
