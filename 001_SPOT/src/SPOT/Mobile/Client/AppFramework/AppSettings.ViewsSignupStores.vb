' Defines the signup settings of the app's view settings as nested partial classes, each deriving
' from MetaStoreContainer: AppSettings holds ViewSettingsNode, which holds ViewSettingsSignupNode
' and ViewSettingsStoresNode. The signup node keeps one private field per setting and exposes it
' through a property. Each getter returns its field and each setter overwrites it, with no logic
' in between. Attributes on each property attach an ordinal, a GUID id, a caption and an access
' marker, so any meaning beyond plain storage comes from whatever reads those attributes. The
' stores node declares no members here.
Imports SPOT.Mobile.Client.AppFramework
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
	Partial Public Class AppSettings
		Inherits MetaStoreContainer

		Partial Class ViewSettingsNode
			Inherits MetaStoreContainer

			Partial Class ViewSettingsSignupNode
				Inherits MetaStoreContainer

				''' <summary>
				''' Backing fields, one per public property below. Nothing here initializes them, so
				''' each stays at its type's default until its setter is called.
				''' </summary>
				Private _CustomerAddressCaption As StringProperty
				Private _PickupDeliveryAddressCaption As StringProperty
				Private _CreditCardCaption As StringProperty
				Private _TermsAndConditionsRequirement As StringProperty
				Private _TermsAndConditionsLinkText As StringProperty
				Private _TermsAndConditionsTitle As StringProperty
				Private _TermsOfServiceCaption As StringProperty
				Private _TermsPrivacyPolicyCaption As StringProperty
				Private _TermsHostGuaranteeCaption As StringProperty
				Private _TermsOtherChargesText As StringProperty
				Private _TermsAgreementText As StringProperty
				''' <summary>
				''' These two ImageProperty fields are the only image-typed settings in the node.
				''' They back the off and on images of the agree button.
				''' </summary>
				Private _TermsAgreeButtonOff As ImageProperty
				Private _TermsAgreeButtonOn As ImageProperty
				Private _TermsAndConditionsContentLink As StringProperty
				''' <summary>
				''' The only MultiLineStringProperty in the node, used for the HTML terms body
				''' rather than a one-line caption.
				''' </summary>
				Private _TermsAndConditionsContentBody As MultiLineStringProperty
				Private _CompleteTitle As StringProperty
				Private _CompleteText As StringProperty
				Private _PleaseLoginText As StringProperty
				Private _PasswordSetupTitle As StringProperty
				Private _PasswordSetupPrompt As StringProperty
				Private _PasswordSetupHint As StringProperty
				Private _PasswordSetupConfirmHint As StringProperty
				Private _PasswordSetupCompleteTitle As StringProperty
				Private _PasswordSetupCompleteMessage As StringProperty
				''' <summary>
				''' The last five fields are BooleanProperty flags rather than text, and they back
				''' the properties at ordinals 68 to 72.
				''' </summary>
				Private _ConfirmPasswordRequired As BooleanProperty
				Private _HideBirthdayField As BooleanProperty
				Private _HideAddress2Field As BooleanProperty
				Private _HideRouteServiceField As BooleanProperty
				Private _HideBuildingNameField As BooleanProperty

				''' <summary>
				''' Ordinals in this node run from 45 here to 72 at the last property, in
				''' declaration order. The GUID and caption are string literals, so renaming the
				''' property leaves the setting's id and label unchanged.
				''' </summary>
				<OrdinalAttribute(45), IdAttribute("{35B49D24-0078-4F9A-949E-480053175F0A}"), CaptionAttribute("Customer Address Caption"), AccessAttribute()>
				Public Property CustomerAddressCaption As StringProperty
					Get
						Return _CustomerAddressCaption
					End Get
					Set(value As StringProperty)
						' The setter stores whatever it is given, including Nothing, with no check
						' and no notification. Every other setter in this node follows the same
						' pattern.
						_CustomerAddressCaption = value
					End Set
				End Property

				''' <summary>
				''' With CustomerAddressCaption and CreditCardCaption, this setting forms a run of
				''' three caption strings at ordinals 45, 46 and 47.
				''' </summary>
				<OrdinalAttribute(46), IdAttribute("{3160A49C-341C-4316-95AF-9180952FB302}"), CaptionAttribute("Pickup/Delivery Address Caption"), AccessAttribute()>
				Public Property PickupDeliveryAddressCaption As StringProperty
					Get
						Return _PickupDeliveryAddressCaption
					End Get
					Set(value As StringProperty)
						_PickupDeliveryAddressCaption = value
					End Set
				End Property

				<OrdinalAttribute(47), IdAttribute("{3B49CBE1-A207-4D76-95C7-C39ED218B14F}"), CaptionAttribute("Credit Card Caption"), AccessAttribute()>
				Public Property CreditCardCaption As StringProperty
					Get
						Return _CreditCardCaption
					End Get
					Set(value As StringProperty)
						_CreditCardCaption = value
					End Set
				End Property

				''' <summary>
				''' The caption names Disabled, Visible and Acknowledge as the expected modes. The
				''' property is still a plain StringProperty, so this setter accepts any string, and
				''' matching it against those three words is left to whatever reads the value.
				''' </summary>
				<OrdinalAttribute(48), IdAttribute("{EFDAED1F-8015-4E39-9ADB-FEC12179A888}"), CaptionAttribute("Terms & Conditions Requirement (Disabled/Visible/Acknowledge)"), AccessAttribute()>
				Public Property TermsAndConditionsRequirement As StringProperty
					Get
						Return _TermsAndConditionsRequirement
					End Get
					Set(value As StringProperty)
						_TermsAndConditionsRequirement = value
					End Set
				End Property

				''' <summary>
				''' From here through ordinal 55, the settings are the link text, title, captions
				''' and agreement wording around the terms step. All of them are StringProperty
				''' values stored unchanged.
				''' </summary>
				<OrdinalAttribute(49), IdAttribute("{3B92DE61-08C4-4A48-A000-273DAAF18F68}"), CaptionAttribute("Terms & Conditions Link Text"), AccessAttribute()>
				Public Property TermsAndConditionsLinkText As StringProperty
					Get
						Return _TermsAndConditionsLinkText
					End Get
					Set(value As StringProperty)
						_TermsAndConditionsLinkText = value
					End Set
				End Property

				<OrdinalAttribute(50), IdAttribute("{6E46B9C0-A11C-4150-A3E7-8511C5CE89B9}"), CaptionAttribute("Terms & Conditions Title"), AccessAttribute()>
				Public Property TermsAndConditionsTitle As StringProperty
					Get
						Return _TermsAndConditionsTitle
					End Get
					Set(value As StringProperty)
						_TermsAndConditionsTitle = value
					End Set
				End Property

				<OrdinalAttribute(51), IdAttribute("{E24C7FB5-DD09-420B-A3E5-A0BBE4F936A3}"), CaptionAttribute("Terms of Service Caption"), AccessAttribute()>
				Public Property TermsOfServiceCaption As StringProperty
					Get
						Return _TermsOfServiceCaption
					End Get
					Set(value As StringProperty)
						_TermsOfServiceCaption = value
					End Set
				End Property

				<OrdinalAttribute(52), IdAttribute("{76EFE631-F94A-4727-9ED0-C469ED4FD0C4}"), CaptionAttribute("Terms Privacy Policy Caption"), AccessAttribute()>
				Public Property TermsPrivacyPolicyCaption As StringProperty
					Get
						Return _TermsPrivacyPolicyCaption
					End Get
					Set(value As StringProperty)
						_TermsPrivacyPolicyCaption = value
					End Set
				End Property

				<OrdinalAttribute(53), IdAttribute("{1E240419-6F7A-4873-B7DF-0240EDFE1620}"), CaptionAttribute("Terms Host Guarantee Caption"), AccessAttribute()>
				Public Property TermsHostGuaranteeCaption As StringProperty
					Get
						Return _TermsHostGuaranteeCaption
					End Get
					Set(value As StringProperty)
						_TermsHostGuaranteeCaption = value
					End Set
				End Property

				<OrdinalAttribute(54), IdAttribute("{E3E1F15D-C1ED-46E1-9370-7DB5A1D38D52}"), CaptionAttribute("Terms Other Charges Text"), AccessAttribute()>
				Public Property TermsOtherChargesText As StringProperty
					Get
						Return _TermsOtherChargesText
					End Get
					Set(value As StringProperty)
						_TermsOtherChargesText = value
					End Set
				End Property

				''' <summary>
				''' Holds the agreement sentence itself. It is separate from the other-charges text
				''' at ordinal 54, so either can be changed without touching the other.
				''' </summary>
				<OrdinalAttribute(55), IdAttribute("{CF39C0CF-78E1-463D-8E7A-E24B3178F3E0}"), CaptionAttribute("Terms Agreement Text"), AccessAttribute()>
				Public Property TermsAgreementText As StringProperty
					Get
						Return _TermsAgreementText
					End Get
					Set(value As StringProperty)
						_TermsAgreementText = value
					End Set
				End Property

				''' <summary>
				''' Tag("DPI") appears only on this property and TermsAgreeButtonOn, which marks the
				''' two image settings apart from every text and flag setting in the node.
				''' </summary>
				<OrdinalAttribute(56), IdAttribute("{F88A98EC-72B3-4537-90A2-73B4C8AAA5AB}"), CaptionAttribute("Terms Agree Button Off Image"), AccessAttribute(), Tag("DPI")>
				Public Property TermsAgreeButtonOff As ImageProperty
					Get
						Return _TermsAgreeButtonOff
					End Get
					Set(value As ImageProperty)
						_TermsAgreeButtonOff = value
					End Set
				End Property

				''' <summary>
				''' The on image at ordinal 57 is the counterpart of the off image at 56. Nothing
				''' here requires both to be set, so either field can remain unassigned
				''' independently.
				''' </summary>
				<OrdinalAttribute(57), IdAttribute("{22C3ACF9-B4CF-4439-B1FD-349921802F64}"), CaptionAttribute("Terms Agree Button On Image"), AccessAttribute(), Tag("DPI")>
				Public Property TermsAgreeButtonOn As ImageProperty
					Get
						Return _TermsAgreeButtonOn
					End Get
					Set(value As ImageProperty)
						_TermsAgreeButtonOn = value
					End Set
				End Property

				''' <summary>
				''' Terms content can come from two settings: this URL string and the HTML body at
				''' ordinal 59. Nothing in this class chooses between them or checks the form of the
				''' URL.
				''' </summary>
				<OrdinalAttribute(58), IdAttribute("{E8DD353A-3775-4A04-95EC-5D1CA6557C8C}"), CaptionAttribute("Terms & Conditions Content Link (URL)"), AccessAttribute()>
				Public Property TermsAndConditionsContentLink As StringProperty
					Get
						Return _TermsAndConditionsContentLink
					End Get
					Set(value As StringProperty)
						_TermsAndConditionsContentLink = value
					End Set
				End Property

				''' <summary>
				''' This is the only property in the node carrying a ResourceKey, which names the
				''' path Content\SignupTermsOfUse.html alongside the stored HTML body.
				''' </summary>
				<OrdinalAttribute(59), IdAttribute("{37A80B03-A688-4417-AEF8-743E765E9EFB}"), CaptionAttribute("Terms & Conditions Content Body (HTML)"), ResourceKey("Content\SignupTermsOfUse.html"), AccessAttribute()>
				Public Property TermsAndConditionsContentBody As MultiLineStringProperty
					Get
						Return _TermsAndConditionsContentBody
					End Get
					Set(value As MultiLineStringProperty)
						_TermsAndConditionsContentBody = value
					End Set
				End Property

				''' <summary>
				''' This completion title and the text at ordinal 61 are distinct from the
				''' password-setup completion title and message at ordinals 66 and 67. Changing one
				''' pair leaves the other as it was.
				''' </summary>
				<OrdinalAttribute(60), IdAttribute("{036B874B-88BA-4FA5-A90B-1AA687A96AD1}"), CaptionAttribute("Signup Completed Title"), AccessAttribute()>
				Public Property CompleteTitle As StringProperty
					Get
						Return _CompleteTitle
					End Get
					Set(value As StringProperty)
						_CompleteTitle = value
					End Set
				End Property

				<OrdinalAttribute(61), IdAttribute("{91ABFB02-D287-4FC2-A5FD-487E3CBADA80}"), CaptionAttribute("Signup Completed Text"), AccessAttribute()>
				Public Property CompleteText As StringProperty
					Get
						Return _CompleteText
					End Get
					Set(value As StringProperty)
						_CompleteText = value
					End Set
				End Property

				<OrdinalAttribute(62), IdAttribute("{3C252F89-A471-4C15-B749-3056093A1C14}"), CaptionAttribute("Please Login Text"), AccessAttribute()>
				Public Property PleaseLoginText As StringProperty
					Get
						Return _PleaseLoginText
					End Get
					Set(value As StringProperty)
						_PleaseLoginText = value
					End Set
				End Property

				''' <summary>
				''' The password-setup strings that follow hold the title, prompt, both field hints,
				''' and the completion title and message, each stored independently.
				''' </summary>
				<OrdinalAttribute(62), IdAttribute("{F6E7C436-205B-4B8C-AF24-43DD94B19445}"), CaptionAttribute("Password Setup Title"), AccessAttribute()>
				Public Property PasswordSetupTitle As StringProperty
					Get
						Return _PasswordSetupTitle
					End Get
					Set(value As StringProperty)
						_PasswordSetupTitle = value
					End Set
				End Property

				<OrdinalAttribute(63), IdAttribute("{D2D786E9-2E97-45CE-8901-7FF240BA4CE4}"), CaptionAttribute("Password Setup Prompt"), AccessAttribute()>
				Public Property PasswordSetupPrompt As StringProperty
					Get
						Return _PasswordSetupPrompt
					End Get
					Set(value As StringProperty)
						_PasswordSetupPrompt = value
					End Set
				End Property

				<OrdinalAttribute(64), IdAttribute("{9B82C81C-78D4-4A76-B83F-456409E33CCE}"), CaptionAttribute("Password Setup Hint"), AccessAttribute()>
				Public Property PasswordSetupHint As StringProperty
					Get
						Return _PasswordSetupHint
					End Get
					Set(value As StringProperty)
						_PasswordSetupHint = value
					End Set
				End Property

				''' <summary>
				''' This hint and ConfirmPasswordRequired at ordinal 68 both concern the confirm
				''' field, but nothing here links them. Each is set on its own, so a hint can exist
				''' while the flag is unset.
				''' </summary>
				<OrdinalAttribute(65), IdAttribute("{FE5EAD48-D9E2-4E7A-947B-D9B4E96CA1AC}"), CaptionAttribute("Password Setup Confirm Hint"), AccessAttribute()>
				Public Property PasswordSetupConfirmHint As StringProperty
					Get
						Return _PasswordSetupConfirmHint
					End Get
					Set(value As StringProperty)
						_PasswordSetupConfirmHint = value
					End Set
				End Property

				<OrdinalAttribute(66), IdAttribute("{A6360D79-278A-4896-A293-D72C8F7AC32A}"), CaptionAttribute("Password Setup Complete Title"), AccessAttribute()>
				Public Property PasswordSetupCompleteTitle As StringProperty
					Get
						Return _PasswordSetupCompleteTitle
					End Get
					Set(value As StringProperty)
						_PasswordSetupCompleteTitle = value
					End Set
				End Property

				<OrdinalAttribute(67), IdAttribute("{13CAFB32-75F4-4034-9187-2CDC43D7C975}"), CaptionAttribute("Password Setup Complete Message"), AccessAttribute()>
				Public Property PasswordSetupCompleteMessage As StringProperty
					Get
						Return _PasswordSetupCompleteMessage
					End Get
					Set(value As StringProperty)
						_PasswordSetupCompleteMessage = value
					End Set
				End Property

				''' <summary>
				''' Unlike the text settings above, this property and the four after it hold
				''' BooleanProperty values, which the setter stores exactly as passed.
				''' </summary>
				<OrdinalAttribute(68), IdAttribute("{88241B6E-5358-4777-8785-8F1672CE381B}"), CaptionAttribute("Confirm Password Required"), AccessAttribute()>
				Public Property ConfirmPasswordRequired As BooleanProperty
					Get
						Return _ConfirmPasswordRequired
					End Get
					Set(value As BooleanProperty)
						_ConfirmPasswordRequired = value
					End Set
				End Property

				''' <summary>
				''' Each Hide flag names one signup form field by its caption. The four flags are
				''' independent, so any combination of them can be stored.
				''' </summary>
				<OrdinalAttribute(69), IdAttribute("{7B73D9B3-1267-4125-A7C8-08C715E5683F}"), CaptionAttribute("Hide Birthday Field"), AccessAttribute()>
				Public Property HideBirthdayField As BooleanProperty
					Get
						Return _HideBirthdayField
					End Get
					Set(value As BooleanProperty)
						_HideBirthdayField = value
					End Set
				End Property

				''' <summary>
				''' Like the other Hide flags, this one has its own GUID and ordinal, 70, so it is
				''' addressed separately from the birthday flag before it.
				''' </summary>
				<OrdinalAttribute(70), IdAttribute("{996E5019-2486-49F2-9344-A50111A88777}"), CaptionAttribute("Hide Address2 Field"), AccessAttribute()>
				Public Property HideAddress2Field As BooleanProperty
					Get
						Return _HideAddress2Field
					End Get
					Set(value As BooleanProperty)
						_HideAddress2Field = value
					End Set
				End Property

				''' <summary>
				''' The route service flag at ordinal 71 sits between the address2 and building name
				''' flags and follows the same plain get and set pattern.
				''' </summary>
				<OrdinalAttribute(71), IdAttribute("{7548C4AA-E0CF-42EB-893C-5C086CD40182}"), CaptionAttribute("Hide Route Service Field"), AccessAttribute()>
				Public Property HideRouteServiceField As BooleanProperty
					Get
						Return _HideRouteServiceField
					End Get
					Set(value As BooleanProperty)
						_HideRouteServiceField = value
					End Set
				End Property

				''' <summary>
				''' The node's settings end here at ordinal 72. The ViewSettingsStoresNode declared
				''' next adds no members in this part of the class.
				''' </summary>
				<OrdinalAttribute(72), IdAttribute("{2C97EDA0-1B9B-4749-AAD0-2D4564FB78CD}"), CaptionAttribute("Hide Building Name Field"), AccessAttribute()>
				Public Property HideBuildingNameField As BooleanProperty
					Get
						Return _HideBuildingNameField
					End Get
					Set(value As BooleanProperty)
						_HideBuildingNameField = value
					End Set
				End Property

			End Class

			Partial Class ViewSettingsStoresNode
				Inherits MetaStoreContainer

			End Class

		End Class

	End Class

End Namespace
