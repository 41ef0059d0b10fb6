' Declares customer-level text, image, link and flag settings for the route pickup and delivery
' view, as properties of ViewSettingsRoutePickupNode, which is nested in ViewSettingsNode, which
' is nested in AppSettings. Each of these classes derives from MetaStoreContainer. The properties
' hold no logic, and each is described only by attributes: an Ordinal position, a fixed GUID ID, a
' Caption and an Access level. Ordinals here run without gaps from 26 to 67 across 42 properties,
' and every one is marked AccessLevel.Customer. Types vary by content: StringProperty for most
' labels, ImageProperty for button states, MultiLineStringProperty for an HTML body and
' BooleanProperty for one switch.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsRoutePickupNode
            Inherits MetaStoreContainer

#Region "   vacation Text"

            ''' <summary>
            ''' The vacation region holds only the two button captions at ordinals 26 and 27. The
            ''' titles after the region carry on the same ordinal sequence without a gap, so the
            ''' region only groups source lines.
            ''' </summary>
            <Ordinal(26)>
            <ID("{1C00631F-6DCA-4CFD-9B3E-3FBB50DD68FE}")>
            <Caption("Vacation Button Caption")>
            <Access(AccessLevel.Customer)>
            Public Property VacationButtonCaption As StringProperty

            <Ordinal(27)>
            <ID("{617F688A-1A7F-4177-B381-90F7A29642C3}")>
            <Caption("Delivery Button Caption")>
            <Access(AccessLevel.Customer)>
            Public Property DeliveryButtonCaption As StringProperty

#End Region


            ''' <summary>
            ''' Titles come as two pairs: a plain submit/cancel pair at 28-29 and a
            ''' delivery-specific pair at 30-31. Each outcome therefore has separate wording for the
            ''' plain case and the delivery case.
            ''' </summary>
            <Ordinal(28)>
            <ID("{78E3813C-613B-4CE1-8831-9345367C0440}")>
            <Caption("Submit Response Title")>
            <Access(AccessLevel.Customer)>
            Public Property SubmitResponseTitle As StringProperty

            <Ordinal(29)>
            <ID("{0635C055-D330-456D-A175-F47E219DB44D}")>
            <Caption("Cancel Response Title")>
            <Access(AccessLevel.Customer)>
            Public Property CancelResponseTitle As StringProperty

            <Ordinal(30)>
            <ID("{2399AB66-40F2-4545-B5A0-CF804D2C959E}")>
            <Caption("Submit Delivery Response Title")>
            <Access(AccessLevel.Customer)>
            Public Property SubmitDeliveryResponseTitle As StringProperty

            <Ordinal(31)>
            <ID("{243DB362-D83D-4B09-A914-4D448A513865}")>
            <Caption("Cancel Delivery Response Title")>
            <Access(AccessLevel.Customer)>
            Public Property CancelDeliveryResponseTitle As StringProperty

            ''' <summary>
            ''' The three already-requested texts at 32-34 are split by pickup, delivery and visits.
            ''' The on-date variants that follow at 35-36 exist only for pickup and delivery, so
            ''' visits have no on-date text in this set.
            ''' </summary>
            <Ordinal(32)>
            <ID("{234A7280-E4A3-491A-B4BE-BA793D19A455}")>
            <Caption("Pickup Already Requested Text")>
            <Access(AccessLevel.Customer)>
            Public Property PickupAlreadyRequestedText As StringProperty

            <Ordinal(33)>
            <ID("{925C0FF2-1C3D-45EA-A66D-6B5B9B8DC3C9}")>
            <Caption("Delivery Already Requested Text")>
            <Access(AccessLevel.Customer)>
            Public Property DeliveryAlreadyRequestedText As StringProperty

            <Ordinal(34)>
            <ID("{10176C50-3937-4EFE-8F57-7CC4DC8A49EE}")>
            <Caption("Visits Already Requested Text")>
            <Access(AccessLevel.Customer)>
            Public Property VisitsAlreadyRequestedText As StringProperty

            <Ordinal(35)>
            <ID("{A3D89188-8FE7-4998-81BA-3D8589D4177D}")>
            <Caption("Pickup Already Scheduled On Date Text")>
            <Access(AccessLevel.Customer)>
            Public Property PickupAlreadyScheduledOnDateText As StringProperty

            <Ordinal(36)>
            <ID("{5ECBF132-6FEB-4367-8B0C-33EFEB3D62DD}")>
            <Caption("Delivery Already Scheduled On Date Text")>
            <Access(AccessLevel.Customer)>
            Public Property DeliveryAlreadyScheduledOnDateText As StringProperty

            <Ordinal(37)>
            <ID("{AF3461FF-7586-496A-9DE2-AE96BA214092}")>
            <Caption("Visit Scheduled Text")>
            <Access(AccessLevel.Customer)>
            Public Property VisitScheduledText As StringProperty

            <Ordinal(38)>
            <ID("{102B73DA-49A1-48A1-BFED-9ED610E1C2D8}")>
            <Caption("Visit Not Scheduled Text")>
            <Access(AccessLevel.Customer)>
            Public Property VisitNotScheduledText As StringProperty

            ''' <summary>
            ''' Select-visit prompts for pickup, delivery and the combined case at 39-41 are three
            ''' independent strings. The combined text is its own setting, not built from the other
            ''' two.
            ''' </summary>
            <Ordinal(39)>
            <ID("{F6274F96-EF4E-48F0-8A19-CEF01427B9C0}")>
            <Caption("Select Pickup Visit Text")>
            <Access(AccessLevel.Customer)>
            Public Property SelectPickupVisitText As StringProperty

            <Ordinal(40)>
            <ID("{DFAD8AAA-FCE3-46E3-A5BC-B8024365F2B2}")>
            <Caption("Select Delivery Visit Text")>
            <Access(AccessLevel.Customer)>
            Public Property SelectDeliveryVisitText As StringProperty

            <Ordinal(41)>
            <ID("{D1981F05-51D1-4CE9-9D90-F942FE2A9657}")>
            <Caption("Select Pickup And Delivery Visit Text")>
            <Access(AccessLevel.Customer)>
            Public Property SelectPickupAndDeliveryVisitText As StringProperty

            ''' <summary>
            ''' The caption keeps the slash of "Cannot Cancel/Vehicle Underway" but the property
            ''' name drops it, so trace uses in code by CannotCancelVehicleUnderwayText rather than
            ''' by caption wording.
            ''' </summary>
            <Ordinal(42)>
            <ID("{730E43E7-232B-4493-A946-36E2115E3C48}")>
            <Caption("Cannot Cancel/Vehicle Underway Text")>
            <Access(AccessLevel.Customer)>
            Public Property CannotCancelVehicleUnderwayText As StringProperty

            <Ordinal(43)>
            <ID("{A79D594C-3787-4E64-B168-6E183AF99E35}")>
            <Caption("Visit Cancelled Text")>
            <Access(AccessLevel.Customer)>
            Public Property VisitCancelledText As StringProperty

            ''' <summary>
            ''' The CCOF texts at 44 and 45 are separate settings, one for scheduling a pickup and
            ''' one for delivery service. Each has its own GUID, so they can be worded differently.
            ''' </summary>
            <Ordinal(44)>
            <ID("{1C9AB14F-53B0-439D-8ACF-EF4126C4503B}")>
            <Caption("CCOF is required to Schedule Pickup Text")>
            <Access(AccessLevel.Customer)>
            Public Property CCOFIsRequiredToSchedulePickupText As StringProperty

            <Ordinal(45)>
            <ID("{A30EC09D-EC89-4ABC-934E-28583DF9C559}")>
            <Caption("CCOF is required to Delivery Service Text")>
            <Access(AccessLevel.Customer)>
            Public Property CCOFIsRequiredToDeliveryServiceText As StringProperty


            ''' <summary>
            ''' Route service strings from 46 to 50 cover the schedule title and the suspend
            ''' sequence: suspend title, prompt, response title and suspended-on-date text.
            ''' </summary>
            <Ordinal(46)>
            <ID("{D0D28230-5357-4878-A772-2CA1E28584E5}")>
            <Caption("Route Service Schedule Title")>
            <Access(AccessLevel.Customer)>
            Public Property RouteServiceScheduleTitle As StringProperty

            <Ordinal(47)>
            <ID("{8E5676D3-6F6A-4099-94CE-9A150B3534EA}")>
            <Caption("Route Service Suspend Title")>
            <Access(AccessLevel.Customer)>
            Public Property RouteServiceSuspendTitle As StringProperty

            <Ordinal(48)>
            <ID("{1B7F572F-F2FE-4498-8121-36AE258246BF}")>
            <Caption("Route Service Suspend Prompt")>
            <Access(AccessLevel.Customer)>
            Public Property RouteServiceSuspendPrompt As StringProperty

            <Ordinal(49)>
            <ID("{1A7D8AF0-5BBA-4456-8F46-DC05A2F427FC}")>
            <Caption("Route Service Suspend Response Title")>
            <Access(AccessLevel.Customer)>
            Public Property RouteServiceSuspendResponseTitle As StringProperty

            <Ordinal(50)>
            <ID("{9D11C079-97AE-4E67-992C-75E18ED74CEA}")>
            <Caption("Route Service Suspended On Date Text")>
            <Access(AccessLevel.Customer)>
            Public Property RouteServiceSuspendedOnDateText As StringProperty

            <Ordinal(51)>
            <ID("{C5CDDB85-2C00-47F9-A5C5-FBA7D9464F73}")>
            <Caption("Route Pending Title")>
            <Access(AccessLevel.Customer)>
            Public Property RoutePendingTitle As StringProperty

            ''' <summary>
            ''' The caption says Message while the property is named RoutePendingText. The GUID in
            ''' ID is the identifier that stays fixed regardless of either wording.
            ''' </summary>
            <Ordinal(52)>
            <ID("{B2B40E96-8A67-49D4-963D-FFCF6C337FCD}")>
            <Caption("Route Pending Message")>
            <Access(AccessLevel.Customer)>
            Public Property RoutePendingText As StringProperty

            <Ordinal(53)>
            <ID("{21CDECD8-1452-4A85-87CE-C006344D2CAC}")>
            <Caption("Enable Delivery Title")>
            <Access(AccessLevel.Customer)>
            Public Property EnableDeliveryTitle As StringProperty

            <Ordinal(54)>
            <ID("{89DF1A5D-9752-437A-91E0-23C8856AF2B2}")>
            <Caption("Enable Delivery Message")>
            <Access(AccessLevel.Customer)>
            Public Property EnableDeliveryMessage As StringProperty

            ''' <summary>
            ''' This is a StringProperty, not an enumeration, so the three modes named in the
            ''' caption (Disabled, Visible, Acknowledge) are not enforced by this declaration, and
            ''' any other text can be stored.
            ''' </summary>
            <Ordinal(55)>
            <ID("{A4CFE5E5-5F44-4AB9-B7F8-1DBC308D7116}")>
            <Caption("Terms & Conditions Requirement (Disabled/Visible/Acknowledge)")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAndConditionsRequirement As StringProperty


            ''' <summary>
            ''' The link text and title at 56-57 only label the terms. The settings that hold the
            ''' terms content itself sit later, at ordinals 65 and 66.
            ''' </summary>
            <Ordinal(56)>
            <ID("{22AFD824-5931-4D9C-AADF-9F0BDB2EBC74}")>
            <Caption("Terms & Conditions Link Text")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAndConditionsLinkText As StringProperty

            <Ordinal(57)>
            <ID("{721778ED-7973-4E79-A4AD-80082AE11C8D}")>
            <Caption("Terms & Conditions Title")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAndConditionsTitle As StringProperty


            ''' <summary>
            ''' The terms captions at 58-62 cover service, privacy policy, host guarantee, other
            ''' charges and agreement wording, all as plain StringProperty values.
            ''' </summary>
            <Ordinal(58)>
            <ID("{B161F0C6-F8DC-4CAD-B4D4-0A139ED72DD0}")>
            <Caption("Terms of Service Caption")>
            <Access(AccessLevel.Customer)>
            Public Property TermsOfServiceCaption As StringProperty

            <Ordinal(59)>
            <ID("{5BA8AC1A-11F7-426C-8FC3-C473D63C83B7}")>
            <Caption("Terms Privacy Policy Caption")>
            <Access(AccessLevel.Customer)>
            Public Property TermsPrivacyPolicyCaption As StringProperty

            <Ordinal(60)>
            <ID("{EF829EEF-1DB4-47F2-AA01-8DCAC2BCE88D}")>
            <Caption("Terms Host Guarantee Caption")>
            <Access(AccessLevel.Customer)>
            Public Property TermsHostGuaranteeCaption As StringProperty

            <Ordinal(61)>
            <ID("{DDA79569-E08E-4385-BF5D-3FC3CA29726D}")>
            <Caption("Terms Other Charges Text")>
            <Access(AccessLevel.Customer)>
            Public Property TermsOtherChargesText As StringProperty

            <Ordinal(62)>
            <ID("{2F88EBE8-FE05-45D6-A04A-DAD30A16C9AC}")>
            <Caption("Terms Agreement Text")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAgreementText As StringProperty

            ''' <summary>
            ''' The off and on agree-button images are the only ImageProperty settings in this file
            ''' and the only ones tagged "DPI". No string setting here carries that tag.
            ''' </summary>
            <Ordinal(63)>
            <ID("{D6CCDC2D-8CA9-4FA6-8686-7AB6690E426C}")>
            <Caption("Terms Agree Button Off Image")>
            <Tag("DPI")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAgreeButtonOff As ImageProperty

            <Ordinal(64)>
            <ID("{04F94278-BE4E-486F-BA09-77C41FE7520D}")>
            <Caption("Terms Agree Button On Image")>
            <Tag("DPI")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAgreeButtonOn As ImageProperty

            ''' <summary>
            ''' The URL is held as a plain StringProperty, and nothing in this declaration checks
            ''' that its text is a well-formed link.
            ''' </summary>
            <Ordinal(65)>
            <ID("{30C27273-26BD-4421-879B-D6E5B2F188BC}")>
            <Caption("Terms & Conditions Content Link (URL)")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAndConditionsContentLink As StringProperty

            ''' <summary>
            ''' This is the only setting here with a ResourceKey, which names
            ''' Content\DeliveryTermsOfUse.html. It is also the only MultiLineStringProperty,
            ''' matching an HTML body that spans many lines.
            ''' </summary>
            <Ordinal(66)>
            <ID("{77E40253-19A9-4E7C-A9A5-12CFEAFBC3E0}")>
            <Caption("Terms & Conditions Content Body (HTML)")>
            <ResourceKey("Content\DeliveryTermsOfUse.html")>
            <Access(AccessLevel.Customer)>
            Public Property TermsAndConditionsContentBody As MultiLineStringProperty

            ''' <summary>
            ''' This is the only BooleanProperty in this file and holds the highest ordinal, 67, so
            ''' the next unused value in this run is 68.
            ''' </summary>
            <Ordinal(67)>
            <ID("{D4CDDB37-9F37-44A5-85B3-CD1D693A11C9}")>
            <Caption("Add To Calendar Enabled")>
            <Access(AccessLevel.Customer)>
            Public Property AddToCalendarEnabled As BooleanProperty

        End Class

    End Class

End Class
End Namespace
