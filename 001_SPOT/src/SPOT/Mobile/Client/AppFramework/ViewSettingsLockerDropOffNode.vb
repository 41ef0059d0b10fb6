' Declares the locker drop-off view settings as typed properties, nested inside the app settings
' and view settings containers, each of which inherits MetaStoreContainer. Every property is
' auto-implemented with no body, so the class holds no logic of its own: each setting is described
' only by its property type and its attributes, which are an ordinal, a GUID string id, a display
' caption and an access level. Regions group the settings by screen of the locker flow. Ordinals
' rise through the file from 47 to 93, with a few values skipped. Most settings are text or colors
' at user access; one integer radius is at system access.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
	Partial Public Class AppSettings
		Inherits MetaStoreContainer

		Partial Public Class ViewSettingsNode
			Inherits MetaStoreContainer

			Partial Public Class ViewSettingsLockerDropOffNode
				Inherits MetaStoreContainer

#Region "  Select Locker Location View  "

				''' <summary>
				''' Ordinal 47 is the lowest in this class, and the next one declared is 48. Ordinal
				''' 49 appears nowhere here, so it is free for a new setting.
				''' </summary>
				<Ordinal(47)> <IDAttribute("{2FF7E1C5-61DA-4F52-A887-9A25C9162109}")>
				<CaptionAttribute("Search Address Hint")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SearchAddressHint() As StringProperty
#End Region

#Region "  Select Locker View  "

				''' <summary>
				''' Every property in this class carries the same four attributes, Ordinal,
				''' IDAttribute, CaptionAttribute and AccessAttribute; only the values differ.
				''' </summary>
				<Ordinal(48)> <IDAttribute("{6EBBD17D-72C8-4423-BD89-9CA655EEB630}")>
				<CaptionAttribute("Type Locker# Hint")>
				<AccessAttribute(AccessLevel.User)>
				Public Property TypeInLockerHint() As StringProperty

#End Region

#Region "  Locker Confirm View  "

				''' <summary>
				''' Ordinals go from 51 to 53 in this region, so 52 is not used by any setting in
				''' this class.
				''' </summary>
				<Ordinal(50)> <IDAttribute("{E7E1CD5A-AB10-43FD-8CD2-F8CEA2084D2C}")>
				<CaptionAttribute("Select Locker Location Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectLockerLocationButtonCaption() As StringProperty

				<Ordinal(51)> <IDAttribute("{DF273DB4-6B07-4ED6-9D9A-D616CF8E6D51}")>
				<CaptionAttribute("Select Locker Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectLockerButtonCaption() As StringProperty

				''' <summary>
				''' The view titles take ordinals 53 to 55. Their regions do not match the screens
				''' they name: both select titles are declared under the Locker Confirm region.
				''' </summary>
				<Ordinal(53)> <IDAttribute("{FF83225D-19B6-4341-B21D-66FAC9A9C8DA}")>
				<CaptionAttribute("Select Locker Location View Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectLockerLocationViewTitle() As StringProperty

				<Ordinal(54)> <IDAttribute("{26B8E2BD-3316-4ACD-8C75-1018D7D50C1E}")>
				<CaptionAttribute("Select Locker View Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectLockerViewTitle() As StringProperty

				<Ordinal(55)> <IDAttribute("{D37658B4-5DA6-4C89-96B2-8C5F1B026E8B}")>
				<CaptionAttribute("Locker Confirm View Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property LockerConfirmViewTitle() As StringProperty

				''' <summary>
				''' The next ordinal after 56 is 60, so 57 to 59 are unused in this class. The
				''' ordinals stay ascending in declaration order despite these gaps.
				''' </summary>
				<Ordinal(56)> <IDAttribute("{00B2B440-F042-448B-BC90-A0B5FCFF52DE}")>
				<CaptionAttribute("Locker Confirm Prompt Message")>
				<AccessAttribute(AccessLevel.User)>
				Public Property LockerConfirmPromptMessage() As StringProperty

#End Region

#Region "  Request Completed View  "
				''' <summary>
				''' All three leading attributes share one line here. The attribute set is the same
				''' as on every other property.
				''' </summary>
				<Ordinal(60)> <IDAttribute("{2DF1E453-5117-4B29-B033-C11AEB8D7CE5}")> <CaptionAttribute("Request Completed Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property RequestCompletedTitle() As StringProperty

				<Ordinal(61)> <IDAttribute("{91729584-C13A-4DB7-AF85-CE8ED7BF14EE}")>
				<CaptionAttribute("Request Completed Message")>
				<AccessAttribute(AccessLevel.User)>
				Public Property RequestCompletedMessage() As StringProperty
#End Region

#Region "  QS Request Not Completed View  "
				''' <summary>
				''' The not-completed screen has three strings, a title, a message and a separate
				''' notification text, while the completed screen above has only a title and
				''' message.
				''' </summary>
				<Ordinal(62)> <IDAttribute("{421BC211-23CA-429E-8CE3-95C66D135E70}")>
				<CaptionAttribute("Request Not Completed Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property RequestNotCompletedTitle() As StringProperty

				<Ordinal(63)> <IDAttribute("{0D7B3623-F730-498A-9A0A-5894416794C8}")>
				<CaptionAttribute("Request Not Completed Message")>
				<AccessAttribute(AccessLevel.User)>
				Public Property RequestNotCompletedMessage() As StringProperty

				<Ordinal(64)> <IDAttribute("{88155C65-DEDD-4ED5-B956-D0FECFF9D3FD}")>
				<CaptionAttribute("Request Not Completed Notification")>
				<AccessAttribute(AccessLevel.User)>
				Public Property RequestNotCompletedNotification() As StringProperty

#End Region

#Region "  Cancel Request View Settings"
				''' <summary>
				''' Each of these single-button regions holds one caption string. The ordinals
				''' continue without a gap: 65, then 66.
				''' </summary>
				<Ordinal(65)> <IDAttribute("{D651B7E1-9E29-4A9E-8FC8-644DD4696101}")>
				<CaptionAttribute("Cancel Request Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property CancelRequestButtonCaption() As StringProperty

#End Region

#Region "  Return To Locker View Settings"
				<Ordinal(66)> <IDAttribute("{34F9D9A8-5005-49DC-8E9E-32A9E1E58FA8}")>
				<CaptionAttribute("Return To Locker Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ReturnToLockerButtonCaption() As StringProperty

#End Region

#Region "  Find Locker Location View  "
				<Ordinal(67)> <IDAttribute("{FC2E67B3-91C3-45AB-84F3-B9C3B03B0EA7}")>
				<CaptionAttribute("Find Locker Location View Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property FindLockerLocationViewTitle() As StringProperty

				<Ordinal(68)> <IDAttribute("{3D549C4B-F684-4003-91FC-5FC2589E7997}")>
				<CaptionAttribute("Find Locker Location Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property FindLockerLocationButtonCaption() As StringProperty

				''' <summary>
				''' This is the only IntegerProperty in the class and the only setting at
				''' AccessLevel.System; every other setting uses AccessLevel.User. Its caption
				''' states the unit as miles, so code that reads the value gets a whole number of
				''' miles.
				''' </summary>
				<Ordinal(69)> <IDAttribute("{7B339EAB-3964-47DE-9D01-C38CFB723A40}")>
				<CaptionAttribute("Locker Banks Selection Radius (miles)")>
				<AccessAttribute(AccessLevel.System)>
				Public Property LockerBanksSelectionRadiusInMiles() As IntegerProperty

				''' <summary>
				''' The Continue button is styled by five settings at ordinals 70 to 74: caption
				''' text, caption shadow color, two background gradient colors and a foreground
				''' color.
				''' </summary>
				<Ordinal(70)> <IDAttribute("{8DEB2F44-ED80-492A-AC90-F695EE225611}")>
				<CaptionAttribute("Continue Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ContinueButtonCaption() As StringProperty

				<Ordinal(71)> <IDAttribute("{4846FE09-21A5-46C4-80E0-5579A89364C1}")>
				<CaptionAttribute("Continue Button Caption Shadow Color")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ContinueButtonCaptionShadowColor() As ColorProperty

				''' <summary>
				''' Gradient colors come in numbered pairs, 1 and 2, so setting only one of them
				''' leaves the other at whatever value it already holds.
				''' </summary>
				<Ordinal(72)> <IDAttribute("{582A2473-3F88-4EBD-9622-C12EDF024E32}")>
				<CaptionAttribute("Continue Button Background Gradient Color 1")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ContinueButtonBackgroundGradientColor1() As ColorProperty

				<Ordinal(73)> <IDAttribute("{6627E9B0-4710-414B-A02A-CAA41BC9B49D}")>
				<CaptionAttribute("Continue Button Background Gradient Color 2")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ContinueButtonBackgroundGradientColor2() As ColorProperty

				<Ordinal(74)> <IDAttribute("{42D5575E-AB97-4625-BFEA-AE5586D5C4CB}")>
				<CaptionAttribute("Continue Button Foreground Color")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ContinueButtonForeColor() As ColorProperty

				''' <summary>
				''' The Select button repeats the Continue button's five-setting pattern with every
				''' ordinal 5 higher: caption 70 becomes 75 and foreground color 74 becomes 79.
				''' </summary>
				<Ordinal(75)> <IDAttribute("{D399E7E2-3DFA-4863-82ED-84C62ED0FDF7}")>
				<CaptionAttribute("Select Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectButtonCaption() As StringProperty

				<Ordinal(76)> <IDAttribute("{8004543C-1C20-44DF-A3D4-74639329C9BF}")>
				<CaptionAttribute("Select Button Caption Shadow Color")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectButtonCaptionShadowColor() As ColorProperty

				<Ordinal(77)> <IDAttribute("{0A5AE6F5-293E-49A4-A083-3AE89DA85441}")>
				<CaptionAttribute("Select Button Background Gradient Color 1")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectButtonBackgroundGradientColor1() As ColorProperty

				<Ordinal(78)> <IDAttribute("{263DD8EA-F5B2-4C29-B134-6E00C4897204}")>
				<CaptionAttribute("Select Button Background Gradient Color 2")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectButtonBackgroundGradientColor2() As ColorProperty

				<Ordinal(79)> <IDAttribute("{E45DBDD5-5D84-48EF-87FE-54CBEE9A4B5A}")>
				<CaptionAttribute("Select Button Foreground Color")>
				<AccessAttribute(AccessLevel.User)>
				Public Property SelectButtonForeColor() As ColorProperty

#End Region

#Region "  Help View  "

				''' <summary>
				''' Help offers two content settings, a link string and an HTML body, declared side
				''' by side at ordinals 80 and 81.
				''' </summary>
				<Ordinal(80)> <IDAttribute("{213F12FE-FB57-4594-815B-EF7A2E590979}")>
				<CaptionAttribute("Help Content Link (URL)")>
				<AccessAttribute(AccessLevel.User)>
				Public Property HelpContentLink() As StringProperty

				''' <summary>
				''' This is the only property with a ResourceKey, which names a content file path.
				''' It is also the only MultiLineStringProperty, because its value is an HTML
				''' document rather than one line of text.
				''' </summary>
				<Ordinal(81)> <IDAttribute("{3FA2343E-2A24-4EC7-AFAD-08535D213D5B}")>
				<CaptionAttribute("Help Content Body (HTML)")>
				<AccessAttribute(AccessLevel.User)>
				<ResourceKey("Content\LockerDropOffHelp.html")>
				Public Property HelpContentBody() As MultiLineStringProperty

				<Ordinal(82)> <IDAttribute("{823C155E-B588-470A-A230-110260885379}")>
				<CaptionAttribute("Help Dismiss Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property HelpDismissButtonCaption() As StringProperty

				''' <summary>
				''' The Off and On images for the dismiss button are the only settings tagged DPI
				''' and the only ImageProperty members in this class.
				''' </summary>
				<Ordinal(83)> <IDAttribute("{6383EA6F-880A-4179-9ECE-D78F495EE3F4}")>
				<CaptionAttribute("Help Dismiss Button Off Image")> <TagAttribute("DPI")>
				<AccessAttribute(AccessLevel.User)>
				Public Property HelpDismissButtonOffImage() As ImageProperty

				<Ordinal(84)> <IDAttribute("{CCC3C784-ADE3-4B6B-B488-C3DDBBE1E0E5}")>
				<CaptionAttribute("Help Dismiss Button On Image")> <TagAttribute("DPI")>
				<AccessAttribute(AccessLevel.User)>
				Public Property HelpDismissButtonOnImage() As ImageProperty

#End Region

#Region "  Orders Ready View  "

				''' <summary>
				''' The orders-ready screen has just a title and a message for unpaid orders; its
				''' buttons are declared in the next region at ordinals 89 and 90.
				''' </summary>
				<Ordinal(85)> <IDAttribute("{59DB3635-64BB-4D07-84BE-BB63A35F3FBC}")>
				<CaptionAttribute("Unpaid Orders Ready Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property UnpaidOrdersReadyTitle() As StringProperty

				<Ordinal(86)> <IDAttribute("{87F84816-B69F-4AFA-B154-92F30D859250}")>
				<CaptionAttribute("Unpaid Orders Ready Message")>
				<AccessAttribute(AccessLevel.User)>
				Public Property UnpaidOrdersReadyMessage() As StringProperty

#End Region

#Region "  Payment Successful View  "

				<Ordinal(87)> <IDAttribute("{EE2C21FF-EE6E-4E13-BDA8-FF1BEF010F9F}")>
				<CaptionAttribute("Payment Successful Title")>
				<AccessAttribute(AccessLevel.User)>
				Public Property PaymentSuccessfulTitle() As StringProperty

				<Ordinal(88)> <IDAttribute("{6FDCD7CD-9F5D-40E7-A341-83FD2420E5CF}")>
				<CaptionAttribute("Payment Successful Message")>
				<AccessAttribute(AccessLevel.User)>
				Public Property PaymentSuccessfulMessage() As StringProperty

				''' <summary>
				''' The two button captions sit under the Payment Successful region, but their names
				''' point to paying and to viewing orders.
				''' </summary>
				<Ordinal(89)> <IDAttribute("{21416A20-8883-4B7B-8414-60EA80DBE39F}")>
				<CaptionAttribute("Pay Now Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property PayNowButtonCaption() As StringProperty

				<Ordinal(90)> <IDAttribute("{B511BE87-E90E-49CC-8B4E-C1254D48207D}")>
				<CaptionAttribute("View Orders Button Caption")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ViewOrdersButtonCaption() As StringProperty

#End Region

#Region "  Scan Results  "

				''' <summary>
				''' Scan results use a foreground and background color pair plus a message. Ordinal
				''' 93 on the message is the highest in the class, so 94 is the next unused value.
				''' </summary>
				<Ordinal(91)> <IDAttribute("{08ECC896-D922-47B0-ADA4-2D13983E6CB1}")>
				<CaptionAttribute("Scan Successful Foreground Color")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ScanSuccessfulForegroundColor() As ColorProperty

				<Ordinal(92)> <IDAttribute("{F1137A00-E6E4-4F09-8750-CB7F4CBC0C18}")>
				<CaptionAttribute("Scan Successful Background Color")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ScanSuccessfulBackgroundColor() As ColorProperty

				<Ordinal(93)> <IDAttribute("{0D9A3E4C-4173-4B6F-92AC-AD610C0FE5B0}")>
				<CaptionAttribute("Scan Successful Message")>
				<AccessAttribute(AccessLevel.User)>
				Public Property ScanSuccessfulMessage() As StringProperty

#End Region

			End Class

		End Class

	End Class
End Namespace
