Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits MetaStoreContainer
        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer
            Partial Public Class ViewSettingsSignupNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Each setting is described only by its attributes: an Ordinal, a fixed GUID ID, a
                ''' Caption and AccessLevel.None. Only the ImageProperty settings also carry
                ''' Tag("DPI").
                ''' </summary>
                <Ordinal(3), ID("{8ADEEAC7-39E3-49ED-8EFB-BF24982F2676}"), Caption("Background Image"), Access(AccessLevel.None), Tag("DPI")>
                Public Property BackgroundImage As ImageProperty

                ''' <summary>
                ''' Starts the signup texts that follow the background image at ordinals 4 to 6. All
                ''' three are plain StringProperty values, and none carries the DPI tag that only
                ''' the image settings have.
                ''' </summary>
                <Ordinal(4), ID("{A2261D55-BF5C-4752-A1A6-AD283777DDEF}"), Caption("Welcome Title"), Access(AccessLevel.None)>
                Public Property WelcomeTitle As StringProperty

                ''' <summary>
                ''' Sits at ordinal 5, between the welcome title and the service selection text.
                ''' </summary>
                <Ordinal(5), ID("{0091C756-F6D0-49F3-A951-CF05EE958FE3}"), Caption("Provide Information Text"), Access(AccessLevel.None)>
                Public Property ProvideInformationText As StringProperty

                ''' <summary>
                ''' Ordinal 6 is the last of the opening texts. The service settings begin right
                ''' after it at ordinal 7.
                ''' </summary>
                <Ordinal(6), ID("{837A07E3-0B6B-4060-BC6B-11E7743CF9DD}"), Caption("Select Service Text"), Access(AccessLevel.None)>
                Public Property SelectServiceText As StringProperty

                ''' <summary>
                ''' The store, route and locker services each follow the same pattern: an Enabled
                ''' flag, a caption, an icon and a Require Credit Card flag, on consecutive
                ''' ordinals.
                ''' </summary>
                <Ordinal(7), ID("{8A76B516-BB5C-4964-812B-09A9DF2C23E1}"), Caption("Store Service Enabled"), Access(AccessLevel.None)>
                Public Property StoreServiceEnabled As BooleanProperty

                ''' <summary>
                ''' Store service caption at ordinal 8, between the Enabled flag at 7 and the icon
                ''' at 9.
                ''' </summary>
                <Ordinal(8), ID("{B312DF22-AE7F-4B2A-ABDE-926EEF13B4C3}"), Caption("Store Service Caption"), Access(AccessLevel.None)>
                Public Property StoreServiceCaption As StringProperty

                ''' <summary>
                ''' As an ImageProperty it carries Tag("DPI"), just like BackgroundImage,
                ''' RouteServiceIcon and LockerServiceIcon. No String, Boolean or Integer setting in
                ''' this class has that tag.
                ''' </summary>
                <Ordinal(9), ID("{D2F5C01F-F967-4F46-8D76-200BFB5ECFC5}"), Caption("Store Service Icon"), Access(AccessLevel.None), Tag("DPI")>
                Public Property StoreServiceIcon As ImageProperty

                ''' <summary>
                ''' Each service has its own Require Credit Card flag: store at 10, route at 14 and
                ''' locker at 21. A change to one service's flag leaves the other two as they were.
                ''' </summary>
                <Ordinal(10), ID("{0D6BDDE2-A63C-4F28-AC62-05BC08AD3B17}"), Caption("Store Service Require Credit Card"), Access(AccessLevel.None)>
                Public Property StoreServiceRequireCreditCard As BooleanProperty

                ''' <summary>
                ''' Opens the route group at ordinal 11. It repeats the store group's four settings
                ''' at 11 to 14 and then adds three route-only settings at 15 to 17.
                ''' </summary>
                <Ordinal(11), ID("{C4533E30-F778-493E-ADA4-FF813B5B4ACC}"), Caption("Route Service Enabled"), Access(AccessLevel.None)>
                Public Property RouteServiceEnabled As BooleanProperty

                ''' <summary>
                ''' Route caption at ordinal 12. It is a StringProperty like the store and locker
                ''' captions at 8 and 19.
                ''' </summary>
                <Ordinal(12), ID("{D7A03D6C-6170-4978-8143-4A4787A552CF}"), Caption("Route Service Caption"), Access(AccessLevel.None)>
                Public Property RouteServiceCaption As StringProperty

                ''' <summary>
                ''' Route icon at ordinal 13, tagged DPI like the other ImageProperty settings.
                ''' </summary>
                <Ordinal(13), ID("{C92720EC-6DD7-474A-8E7F-35034F5C5285}"), Caption("Route Service Icon"), Access(AccessLevel.None), Tag("DPI")>
                Public Property RouteServiceIcon As ImageProperty

                ''' <summary>
                ''' Route credit card flag at ordinal 14. It closes the four settings that the route
                ''' group shares with the store and locker groups.
                ''' </summary>
                <Ordinal(14), ID("{08BE44E6-2E86-4A61-AADD-94D63C2BA7AE}"), Caption("Route Service Require Credit Card"), Access(AccessLevel.None)>
                Public Property RouteServiceRequireCreditCard As BooleanProperty

                ''' <summary>
                ''' Only the route service has an address flag and the scheduled and on-demand
                ''' texts. The store and locker services have no matching settings.
                ''' </summary>
                <Ordinal(15), ID("{5C6AC36F-7DB8-4E1D-8740-23C8F0DA5409}"), Caption("Route Service Require Address"), Access(AccessLevel.None)>
                Public Property RouteServiceRequireAddress As BooleanProperty

                ''' <summary>
                ''' Scheduled text at ordinal 16. Its counterpart for on-demand route service
                ''' follows at 17.
                ''' </summary>
                <Ordinal(16), ID("{C8334EC4-A2D7-437F-9524-0EDA0E6141A5}"), Caption("Route Service Scheduled Text"), Access(AccessLevel.None)>
                Public Property RouteServiceScheduledText As StringProperty

                ''' <summary>
                ''' On-demand text at ordinal 17. It is the last route-only setting before the
                ''' locker group takes ordinals 18 to 21.
                ''' </summary>
                <Ordinal(17), ID("{68789769-94E0-42CC-8F8A-6A19623C1A9D}"), Caption("Route Service On-Demand Text"), Access(AccessLevel.None)>
                Public Property RouteServiceOnDemandText As StringProperty

                ''' <summary>
                ''' Opens the locker group at ordinal 18 with the same order as the store group:
                ''' Enabled, Caption, Icon, Require Credit Card. The locker group has nothing after
                ''' those four.
                ''' </summary>
                <Ordinal(18), ID("{FD948194-1E7F-438C-A9C6-C85725A1A16D}"), Caption("Locker Service Enabled"), Access(AccessLevel.None)>
                Public Property LockerServiceEnabled As BooleanProperty

                ''' <summary>
                ''' Locker caption at ordinal 19.
                ''' </summary>
                <Ordinal(19), ID("{A950274A-B014-45BA-A374-46814278EE48}"), Caption("Locker Service Caption"), Access(AccessLevel.None)>
                Public Property LockerServiceCaption As StringProperty

                ''' <summary>
                ''' Locker icon at ordinal 20, tagged DPI like the other ImageProperty settings.
                ''' </summary>
                <Ordinal(20), ID("{A6C9CF89-5AA1-4A58-A2D7-9B6483B4C608}"), Caption("Locker Service Icon"), Access(AccessLevel.None), Tag("DPI")>
                Public Property LockerServiceIcon As ImageProperty

                ''' <summary>
                ''' Locker credit card flag at ordinal 21. It ends the three per-service groups,
                ''' which span ordinals 7 to 21.
                ''' </summary>
                <Ordinal(21), ID("{626D513C-7358-4748-9CB4-59888D2C74AE}"), Caption("Locker Service Require Credit Card"), Access(AccessLevel.None)>
                Public Property LockerServiceRequireCreditCard As BooleanProperty

                ''' <summary>
                ''' Begins the Almost Done texts at ordinals 22 to 25. Later in the class, ordinals
                ''' 73 to 102 hold the integer ids for the same Almost Done page.
                ''' </summary>
                <Ordinal(22), ID("{6C9C454A-544B-40D6-9BEA-B970939BE2B8}"), Caption("Almost Done Title"), Access(AccessLevel.None)>
                Public Property AlmostDoneTitle As StringProperty

                ''' <summary>
                ''' Home store selection text at ordinal 23.
                ''' </summary>
                <Ordinal(23), ID("{5DFE7840-D77E-4C5E-94A1-4C0EE1595684}"), Caption("Select Home Store Text"), Access(AccessLevel.None)>
                Public Property SelectHomeStoreText As StringProperty

                ''' <summary>
                ''' Address information text at ordinal 24. The route service's Require Address flag
                ''' at 15 is the only address setting that comes before the Almost Done group.
                ''' </summary>
                <Ordinal(24), ID("{B9DCD6BB-D6D4-4B82-A630-DCC36800AFE5}"), Caption("Address Information Text"), Access(AccessLevel.None)>
                Public Property AddressInformationText As StringProperty

                ''' <summary>
                ''' Additional information text at ordinal 25. The ordinals then continue at 27 with
                ''' the route address confirmation pair.
                ''' </summary>
                <Ordinal(25), ID("{1066C0A0-F55A-4133-863E-6B538A56325C}"), Caption("Additional Information Text"), Access(AccessLevel.None)>
                Public Property AdditionalInformationText As StringProperty

                ''' <summary>
                ''' The confirm route address message is a Title/Body pair, with this title at 27
                ''' and the body at 28.
                ''' </summary>
                <Ordinal(27), ID("{F902B3BA-74DC-407B-9B3C-815CB9E1D217}"), Caption("Confirm Route Address Message Title"), Access(AccessLevel.None)>
                Public Property ConfirmRouteAddressMessageTitle As StringProperty

                ''' <summary>
                ''' Body for the confirm route address message whose title is at ordinal 27.
                ''' </summary>
                <Ordinal(28), ID("{5487EA10-D3AC-44A0-9F7F-6DB8F3E632E7}"), Caption("Confirm Route Address Message Body"), Access(AccessLevel.None)>
                Public Property ConfirmRouteAddressMessageBody As StringProperty

                ''' <summary>
                ''' Manual address title at ordinal 29. It comes before the flag that chooses
                ''' component-wise address entry.
                ''' </summary>
                <Ordinal(29), ID("{32BF3E16-67DE-41AD-B4BD-A26569F48B11}"), Caption("Manual Address Title"), Access(AccessLevel.None)>
                Public Property ManualAddressTitle As StringProperty

                ''' <summary>
                ''' BooleanProperty at ordinal 30, the only flag among the address texts. By its
                ''' caption it controls whether the address is entered by components.
                ''' </summary>
                <Ordinal(30), ID("{08CBF1AB-2405-4AF1-ACDB-C1B6470D2168}"), Caption("Enter Address By Components"), Access(AccessLevel.None)>
                Public Property EnterAddressByComponents As BooleanProperty

                ''' <summary>
                ''' Validate address button text. It shares ordinal 31 with
                ''' ValidateRouteAddressButtonTitle, which follows.
                ''' </summary>
                <Ordinal(31), ID("{733C056D-DE6B-491D-BDC7-E1411DA724E0}"), Caption("Validate Address Button Title"), Access(AccessLevel.None)>
                Public Property ValidateAddressButtonTitle As StringProperty

                ''' <summary>
                ''' ValidateRouteAddressButtonTitle_OK below holds the caption for this same button
                ''' once the address is validated.
                ''' </summary>
                <Ordinal(31), ID("{F3787933-EB5A-41FD-BFA4-B9EEF0699C5C}"), Caption("Validate Route Address Button Title"), Access(AccessLevel.None)>
                Public Property ValidateRouteAddressButtonTitle As StringProperty

                ''' <summary>
                ''' Holds the button text for the validated state, at ordinal 32. The suffix _OK is
                ''' part of the property name and differs from the caption's "- Validated".
                ''' </summary>
                <Ordinal(32), ID("{1A8D0660-ECEF-40E5-8AF9-07EC2759F350}"), Caption("Validate Route Address Button Title - Validated"), Access(AccessLevel.None)>
                Public Property ValidateRouteAddressButtonTitle_OK As StringProperty

                ''' <summary>
                ''' Address feedback texts come as Title/Body pairs on consecutive ordinals:
                ''' invalid, outside the delivery area, unable to assign a delivery area, route
                ''' address valid, and the multi-stop confirm and valid messages.
                ''' </summary>
                <Ordinal(33), ID("{DD8156CD-CE51-46CA-AFC2-B25C0F19079E}"), Caption("Address Invalid Message Title"), Access(AccessLevel.None)>
                Public Property AddressInvalidMessageTitle As StringProperty

                ''' <summary>
                ''' Body paired with AddressInvalidMessageTitle. Each message in this group puts its
                ''' Title on one ordinal and its Body on the next.
                ''' </summary>
                <Ordinal(34), ID("{6E98B039-792E-417F-9D59-42C4EFF1F111}"), Caption("Address Invalid Message Body"), Access(AccessLevel.None)>
                Public Property AddressInvalidMessageBody As StringProperty

                ''' <summary>
                ''' Title for the outside-delivery-area message at ordinal 35. Its body is at 36.
                ''' </summary>
                <Ordinal(35), ID("{CE0F9220-7BA7-4625-9F11-6CFE0DE812A2}"), Caption("Address Outside Delivery Area Message Title"), Access(AccessLevel.None)>
                Public Property AddressOutsideDeliveryAreaMessageTitle As StringProperty

                ''' <summary>
                ''' Body at ordinal 36. The caption text here differs in spelling from the property
                ''' name, so a search by caption and a search by name give different strings.
                ''' </summary>
                <Ordinal(36), ID("{22180B57-F57E-4E4C-A4B8-20B2031F7227}"), Caption("Address Outside Delivery Area Messsage Body"), Access(AccessLevel.None)>
                Public Property AddressOutsideDeliveryAreaMessageBody As StringProperty

                ''' <summary>
                ''' Unlike the other titles in this group, the name ends in Title without the word
                ''' Message. Ordinal 37; its body follows at 38.
                ''' </summary>
                <Ordinal(37), ID("{22C868B2-B145-4915-B8E7-DE6664A0B12E}"), Caption("Address Unable Assign Delivery Area Title"), Access(AccessLevel.None)>
                Public Property AddressUnableAssignDeliveryAreaTitle As StringProperty

                ''' <summary>
                ''' Body at ordinal 38, pairing with AddressUnableAssignDeliveryAreaTitle.
                ''' </summary>
                <Ordinal(38), ID("{B8398E84-945F-4877-9D88-C016971CE902}"), Caption("Address Unable Assign Delivery Area Body"), Access(AccessLevel.None)>
                Public Property AddressUnableAssignDeliveryAreaBody As StringProperty

                ''' <summary>
                ''' Route address valid title at ordinal 39. Its body follows at 40.
                ''' </summary>
                <Ordinal(39), ID("{475E0894-087B-4B13-A4B6-C018CE8FCF3C}"), Caption("Route Address Valid Message Title"), Access(AccessLevel.None)>
                Public Property RouteAddressValidMessageTitle As StringProperty

                ''' <summary>
                ''' Route address valid body at ordinal 40, the same ordinal as
                ''' MultiStopAddressConfirmMessageTitle right after it.
                ''' </summary>
                <Ordinal(40), ID("{4C4C0FE1-6315-4D9A-B872-8F35666BF3C5}"), Caption("Route Address Valid Message Body"), Access(AccessLevel.None)>
                Public Property RouteAddressValidMessageBody As StringProperty

                ''' <summary>
                ''' Starts the multi-stop pairs: the confirm title and body at 40 and 41, then the
                ''' valid title and body at 42 and 43.
                ''' </summary>
                <Ordinal(40), ID("{F7CD5AD8-80C8-45C9-B5C1-D38EA86433AF}"), Caption("Multi-Stop Address Confirm Message Title"), Access(AccessLevel.None)>
                Public Property MultiStopAddressConfirmMessageTitle As StringProperty

                ''' <summary>
                ''' Multi-stop confirm body at ordinal 41.
                ''' </summary>
                <Ordinal(41), ID("{E2FB22F8-60B8-44F7-A091-6DC2AC08F5A7}"), Caption("Multi-Stop Address Confirm Message Body"), Access(AccessLevel.None)>
                Public Property MultiStopAddressConfirmMessageBody As StringProperty

                ''' <summary>
                ''' Multi-stop valid title at ordinal 42.
                ''' </summary>
                <Ordinal(42), ID("{C09295A0-3333-4465-B3CC-A0F1BA021B31}"), Caption("Multi-Stop Address Valid Message Title"), Access(AccessLevel.None)>
                Public Property MultiStopAddressValidMessageTitle As StringProperty

                ''' <summary>
                ''' Multi-stop valid body at ordinal 43, which closes the Title/Body pairs.
                ''' </summary>
                <Ordinal(43), ID("{FFD9F219-3E47-4EBC-A915-1305B28472B7}"), Caption("Multi-Stop Address Valid Message Body"), Access(AccessLevel.None)>
                Public Property MultiStopAddressValidMessageBody As StringProperty

                ''' <summary>
                ''' Confirm title at ordinal 44, the last text setting in this class. The next
                ''' setting jumps to ordinal 73, where the integer id group begins.
                ''' </summary>
                <Ordinal(44), ID("{4510FF3E-66B5-4223-A3C5-350FB5ACD364}"), Caption("Confirm Title"), Access(AccessLevel.None)>
                Public Property ConfirmTitle As StringProperty

                ''' <summary>
                ''' The Android layout and view ids of the Almost Done sign-up page. The defaults are the numbers that the
                ''' app's resources fix for them (values/public.xml).
                ''' </summary>
                <Ordinal(73), ID("{1C9D7084-E361-48A5-A895-B2493356EE86}"), Caption("Almost Done Layout ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneLayoutID As IntegerProperty

                ''' <summary>
                ''' IntegerProperty at ordinal 74, the layout id for the title part of the Almost
                ''' Done page. The title view's own id is the next setting at 75.
                ''' </summary>
                <Ordinal(74), ID("{AFF7A4EC-1A9D-43BF-B1B6-C462A96F5FD6}"), Caption("Almost Done Title Layout ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneTitleLayoutID As IntegerProperty

                ''' <summary>
                ''' Id of the title view itself at ordinal 75, as opposed to the title layout at 74.
                ''' </summary>
                <Ordinal(75), ID("{15FDD6DC-71D1-4E7A-8AA6-0851506ABBB4}"), Caption("Almost Done Title ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneTitleID As IntegerProperty

                ''' <summary>
                ''' Id of the label that shows the additional information text, the string setting
                ''' at ordinal 25.
                ''' </summary>
                <Ordinal(76), ID("{B7625180-6506-479A-94EE-CFE9909ADD16}"), Caption("Almost Done Additional Information Text Label ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneAdditionalInformationTextLabelID As IntegerProperty

                ''' <summary>
                ''' Progress bar layout id at ordinal 77. Its name starts with AddressRoute rather
                ''' than AlmostDone, unlike its neighbours.
                ''' </summary>
                <Ordinal(77), ID("{4AC4F209-F329-4AF5-B30C-EAEAD84F349C}"), Caption("Address Route Validation Progress Bar Layout ID"), Access(AccessLevel.None)>
                Public Property AddressRouteValidationProgressBarLayoutID As IntegerProperty

                ''' <summary>
                ''' The property name contains RL, but the caption reads "Almost Done Address
                ''' Container ID". Matching by caption and matching by name give different results
                ''' here.
                ''' </summary>
                <Ordinal(78), ID("{1C197A18-B49E-4C3F-91A4-D704A51A110A}"), Caption("Almost Done Address Container ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneRLAddressContainerID As IntegerProperty

                ''' <summary>
                ''' Id of the main address input field at ordinal 79. Its icon id is at 80 and the
                ''' second address line is at 82.
                ''' </summary>
                <Ordinal(79), ID("{FCEA5793-BE34-4553-A708-D90DFC379C00}"), Caption("Almost Done Address Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneAddressInputFieldID As IntegerProperty

                ''' <summary>
                ''' Id of the icon beside the address input field at ordinal 79.
                ''' </summary>
                <Ordinal(80), ID("{FD196D87-CB9B-4589-93EE-E2C46639932B}"), Caption("Almost Done Address Input Field Icon ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneAddressInputFieldIconID As IntegerProperty

                ''' <summary>
                ''' The property name lacks the ID suffix that its caption "Almost Done Address
                ''' Input Mask ID" carries. It is still an IntegerProperty like the other ids in
                ''' this group.
                ''' </summary>
                <Ordinal(81), ID("{27C92E2E-512D-49E3-9B59-2D0E12FFCA4C}"), Caption("Almost Done Address Input Mask ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneAddressInputMask As IntegerProperty

                ''' <summary>
                ''' Id of the second address line input at ordinal 82.
                ''' </summary>
                <Ordinal(82), ID("{59BE73C4-8608-4C02-A4FF-419AE1C817D6}"), Caption("Almost Done Address 2 Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneAddress2InputFieldID As IntegerProperty

                ''' <summary>
                ''' The building input field id. The property name is spelled as it stands, and its
                ''' caption uses the spelling "Building Input Field ID".
                ''' </summary>
                <Ordinal(83), ID("{A628201E-A7D0-4652-982D-F57CDED83F8A}"), Caption("Almost Done Building Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneBuildingInputFileldID As IntegerProperty

                ''' <summary>
                ''' Id of the route validation container at ordinal 84. Ordinals 85 to 88 hold the
                ''' route service input icon, hint and text ids and the validation button id.
                ''' </summary>
                <Ordinal(84), ID("{D973D4E2-EF73-4582-853A-412188A89197}"), Caption("Almost Done Route Validation Container ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneRouteValidationContainerID As IntegerProperty

                ''' <summary>
                ''' Id of the route service input field icon at ordinal 85.
                ''' </summary>
                <Ordinal(85), ID("{F35883FC-5F22-416E-92B1-915A8D56D792}"), Caption("Almost Done Route Service Input Field Icon ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneRouteServiceInputFieldIconID As IntegerProperty

                ''' <summary>
                ''' Id of the route service input field hint at ordinal 86.
                ''' </summary>
                <Ordinal(86), ID("{136793D1-C07C-4DB7-8BA1-905C5AA5DBB7}"), Caption("Almost Done Route Service Input Field Hint ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneRouteServiceInputFieldHintID As IntegerProperty

                ''' <summary>
                ''' Id of the route service input field text at ordinal 87.
                ''' </summary>
                <Ordinal(87), ID("{9C608C49-4444-4E8E-B806-14ACC7AE2E69}"), Caption("Almost Done Route Service Input Field Text ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneRouteServiceInputFieldTextID As IntegerProperty

                ''' <summary>
                ''' Id of the route validation button at ordinal 88. ValidateRouteAddressButtonTitle
                ''' and ValidateRouteAddressButtonTitle_OK hold the button's captions.
                ''' </summary>
                <Ordinal(88), ID("{3B7921A5-10D1-4297-8DCC-248B0B5903E0}"), Caption("Almost Done Route Validation Button ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneRouteValidationButtonID As IntegerProperty

                ''' <summary>
                ''' Id of the benefits view at ordinal 89.
                ''' </summary>
                <Ordinal(89), ID("{F7CFDBC2-9891-4F95-8BA2-058A0A7D4134}"), Caption("Almost Done Benefits ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneBenefitsID As IntegerProperty

                ''' <summary>
                ''' Id of the notes input field at ordinal 90.
                ''' </summary>
                <Ordinal(90), ID("{FA7B9CCF-B401-40D4-8F7E-2A11D4A2D987}"), Caption("Almost Done Notes Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneNotesInputFieldID As IntegerProperty

                ''' <summary>
                ''' Id of the locker container at ordinal 91. The locker PIN container follows at 92
                ''' and the locker input field at 93.
                ''' </summary>
                <Ordinal(91), ID("{8CB08776-AAD4-459C-ABA7-4B5F12187EB4}"), Caption("Almost Done Locker Container ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneLockerContainerID As IntegerProperty

                ''' <summary>
                ''' The property name says FramePin, while the caption reads "Locker PIN Container
                ''' ID".
                ''' </summary>
                <Ordinal(92), ID("{07DE6E97-EA43-4F5F-8470-B587A386F4A8}"), Caption("Almost Done Locker PIN Container ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneLockerFramePinContainerID As IntegerProperty

                ''' <summary>
                ''' Id of the locker input field at ordinal 93, the last of the locker ids.
                ''' </summary>
                <Ordinal(93), ID("{5A87BF9C-2F63-4374-9795-873CECE52611}"), Caption("Almost Done Locker Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneLockerInputFieldID As IntegerProperty

                ''' <summary>
                ''' Opens the credit card ids at ordinals 94 to 98: number field, number icon,
                ''' camera icon, expiration date and billing zip.
                ''' </summary>
                <Ordinal(94), ID("{8841A58A-4015-4CF2-874D-8DE62C12F205}"), Caption("Almost Done Credit Card Number Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneCreditCardNumberInputFieldID As IntegerProperty

                ''' <summary>
                ''' Id of the icon beside the credit card number field at ordinal 94.
                ''' </summary>
                <Ordinal(95), ID("{5DAD8CE8-33C6-4482-8037-9B000288B0CA}"), Caption("Almost Done Credit Card Number Input Field Icon ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneCreditCardNumberInputFieldIconID As IntegerProperty

                ''' <summary>
                ''' The property name contains Menu, which its caption "Almost Done Credit Card
                ''' Camera Icon ID" does not.
                ''' </summary>
                <Ordinal(96), ID("{E0690735-7FDF-42F1-9DA3-0866630F33E0}"), Caption("Almost Done Credit Card Camera Icon ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneCreditCardCameraIconMenuID As IntegerProperty

                ''' <summary>
                ''' The expiration date field is named with Payment rather than CreditCard, unlike
                ''' the neighbouring card ids.
                ''' </summary>
                <Ordinal(97), ID("{2A9398CF-A384-48D6-9D37-C6F1880140FB}"), Caption("Almost Done Payment Expiration Date Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDonePaymentExpirationDateInputFieldID As IntegerProperty

                ''' <summary>
                ''' Id of the billing zip input field at ordinal 98, the last of the card ids.
                ''' </summary>
                <Ordinal(98), ID("{36E1908C-925E-4998-BEA7-1D68B9F7AE86}"), Caption("Almost Done Credit Card Billing Zip Input Field ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneCreditCardBillingZipInputFieldID As IntegerProperty

                ''' <summary>
                ''' Opens the text notification ids at ordinals 99 to 102: the switch, its text
                ''' view, its icon and a separator.
                ''' </summary>
                <Ordinal(99), ID("{54A36FA3-96D2-4AE0-A3E8-D3903D6BB06B}"), Caption("Almost Done Text Notification Switch ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneTextNotificationSwitchID As IntegerProperty

                ''' <summary>
                ''' The property name ends in TextViewID, while the caption says "Switch Text ID".
                ''' </summary>
                <Ordinal(100), ID("{C9DD01D7-A744-41B3-B7DD-5E90A2AB315F}"), Caption("Almost Done Text Notification Switch Text ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneTextNotificationSwitchTextViewID As IntegerProperty

                ''' <summary>
                ''' Id of the text notification switch icon at ordinal 101.
                ''' </summary>
                <Ordinal(101), ID("{4CE595B5-FC99-45B2-BCFB-DF9498455D63}"), Caption("Almost Done Text Notification Switch Icon ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneTextNotificationSwitchIconID As IntegerProperty

                ''' <summary>
                ''' The property name drops the word Notification that the caption "Almost Done Text
                ''' Notification Separator ID" keeps. At ordinal 102 it is the highest ordinal in
                ''' this class.
                ''' </summary>
                <Ordinal(102), ID("{2069A310-B27B-4599-9882-72AB76E0B3FB}"), Caption("Almost Done Text Notification Separator ID"), Access(AccessLevel.None)>
                Public Property AlmostDoneTextSwitchSeparatorID As IntegerProperty
            End Class
        End Class
    End Class
End Namespace
