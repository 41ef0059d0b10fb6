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
					''' Backing fields have no initializer, so every property reads Nothing until a
					''' value is assigned. Each getter and setter is a plain pass-through, with no
					''' check, no default and no change notification.
					''' </summary>
					Private _Address2InputFieldHint As StringProperty
					''' <summary>
					''' City through Apartment, like Address2 above them, are hint fields with no
					''' icon field beside them. The first icon field belongs to the single-line
					''' address.
					''' </summary>
					Private _CityInputFieldHint As StringProperty
					Private _StateProvinceInputFieldHint As StringProperty
					Private _PostalCodeInputFieldHint As StringProperty
					Private _BuildingNameInputFieldHint As StringProperty
					Private _ApartmentInputFieldHint As StringProperty
					Private _AddressInputFieldHint As StringProperty
					''' <summary>
					''' From here on, each ImageProperty field directly follows the StringProperty
					''' field it pairs with. The exceptions are the password show and hide icons
					''' further down.
					''' </summary>
					Private _AddressInputFieldIcon As ImageProperty
					Private _PhoneInputFieldHint As StringProperty
					Private _PhoneInputFieldIcon As ImageProperty
					Private _ConfirmationCodeInputFieldHint As StringProperty
					Private _ConfirmationCodeInputFieldIcon As ImageProperty
					Private _EmailInputFieldHint As StringProperty
					Private _EmailInputFieldIcon As ImageProperty
					Private _PasswordInputFieldHint As StringProperty
					Private _PasswordInputFieldIcon As ImageProperty
					''' <summary>
					''' These two are the only ImageProperty fields with no StringProperty field of
					''' their own. Both sit straight after the password icon field.
					''' </summary>
					Private _PasswordInputShowIcon As ImageProperty
					Private _PasswordInputHideIcon As ImageProperty
					''' <summary>
					''' Confirm-password keeps its own hint and icon fields, separate from the
					''' password pair above, so its text and image can differ from those.
					''' </summary>
					Private _ConfirmPasswordInputFieldHint As StringProperty
					Private _ConfirmPasswordInputFieldIcon As ImageProperty
					Private _CreditCardNumberInputFieldHint As StringProperty
					Private _CreditCardNumberInputFieldIcon As ImageProperty
					''' <summary>
					''' This field name keeps "Number" while the icon field below drops it. Each
					''' spelling matches its own property name, so renaming one means changing the
					''' field and the property together.
					''' </summary>
					Private _CreditCardNumberExpirationInputFieldHint As StringProperty
					Private _CreditCardExpirationInputFieldIcon As ImageProperty
					Private _BillingPostalCodeInputFieldHint As StringProperty
					Private _BillingPostalCodeInputFieldIcon As ImageProperty
					Private _ReferralCodeInputFieldHint As StringProperty
					Private _ReferralCodeInputFieldIcon As ImageProperty
					Private _PromoCodeInputFieldHint As StringProperty
					Private _PromoCodeInputFieldIcon As ImageProperty
					''' <summary>
					''' Typed as StringProperty even though it holds a switch caption rather than an
					''' input hint, so it is read and written exactly like the hints.
					''' </summary>
					Private _TextNotificationSwitchCaption As StringProperty
					Private _TextNotificationSwitchIcon As ImageProperty
					''' <summary>
					''' Field names from here to the end drop "InputField", in step with the
					''' property names that use them.
					''' </summary>
					Private _ServiceTypeHint As StringProperty
					Private _ServiceTypeIcon As ImageProperty
					Private _LockerHint As StringProperty
					Private _LockerIcon As ImageProperty
					Private _LockerPINHint As StringProperty
					Private _LockerPINIcon As ImageProperty
					Private _LockerIDHint As StringProperty
					''' <summary>
					''' Last of the 40 backing fields: 22 StringProperty and 18 ImageProperty, one
					''' per property and one per ordinal from 10 through 49.
					''' </summary>
					Private _LockerIDIcon As ImageProperty

					''' <summary>
					''' Each setting's display order, identifier, caption and access level are
					''' declared as attributes rather than in code, which keeps the getter and
					''' setter trivial. Ordinals follow declaration order and start at 10 in this
					''' node, so a setting inserted between two others needs an ordinal between
					''' theirs.
					''' </summary>
					<OrdinalAttribute(10)>
					<IDAttribute("{E1D19A45-D7E7-4B98-94BB-ADD7450369F9}")>
					<CaptionAttribute("Address Line 2 Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property Address2InputFieldHint As StringProperty
						Get
							Return _Address2InputFieldHint
						End Get
						Set(value As StringProperty)
							' The value is stored as given, including Nothing, so assigning
							' Nothing leaves the getter returning Nothing rather than an empty
							' hint.
							_Address2InputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' Ordinals 10 to 15 are consecutive whole numbers. A new hint placed between
					''' City at 11 and State/Province at 12 therefore has no free whole number, and
					''' every later ordinal would have to shift up by one.
					''' </summary>
					<OrdinalAttribute(11)>
					<IDAttribute("{A76615B3-A70C-48D4-BE43-46F984C7EA7F}")>
					<CaptionAttribute("City Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property CityInputFieldHint As StringProperty
						Get
							' Nothing is cached or computed here; the value returned is whatever
							' the most recent setter call stored.
							Return _CityInputFieldHint
						End Get
						Set(value As StringProperty)
							' The old value is overwritten without any comparison, so assigning
							' the same object again does nothing beyond the store itself.
							_CityInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The caption writes "State/Province" with a slash, which a property name
					''' cannot contain, so the two forms differ. Lookups by name use
					''' StateProvinceInputFieldHint.
					''' </summary>
					<OrdinalAttribute(12)>
					<IDAttribute("{75C1EA66-A65A-45A0-96CE-1C7EA6D4E9F9}")>
					<CaptionAttribute("State/Province Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property StateProvinceInputFieldHint As StringProperty
						Get
							Return _StateProvinceInputFieldHint
						End Get
						Set(value As StringProperty)
							' No lock guards this field or any other in the node, so callers that
							' share one instance across threads must coordinate reads and writes
							' themselves.
							_StateProvinceInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' Postal code at 13 is a hint only. Unlike the billing postal code setting
					''' later in the node, it has no icon property.
					''' </summary>
					<OrdinalAttribute(13)>
					<IDAttribute("{048E3C4C-919D-4715-9B3A-C6C1EA948E7F}")>
					<CaptionAttribute("Postal Code Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PostalCodeInputFieldHint As StringProperty
						Get
							Return _PostalCodeInputFieldHint
						End Get
						Set(value As StringProperty)
							_PostalCodeInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' Every setting in this node carries AccessLevel.ReadWrite; none is marked
					''' with any other access level.
					''' </summary>
					<OrdinalAttribute(14)>
					<IDAttribute("{C715FD29-034D-4C1F-8924-8292408B0B23}")>
					<CaptionAttribute("Building Name Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property BuildingNameInputFieldHint As StringProperty
						Get
							Return _BuildingNameInputFieldHint
						End Get
						Set(value As StringProperty)
							_BuildingNameInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' Apartment at 15 ends the six address-part hints. All six are StringProperty
					''' settings without the DPI tag.
					''' </summary>
					<OrdinalAttribute(15)>
					<IDAttribute("{3BF3E6AD-7A5F-4B30-9227-D957BF7B9CCE}")>
					<CaptionAttribute("Apartment Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ApartmentInputFieldHint As StringProperty
						Get
							Return _ApartmentInputFieldHint
						End Get
						Set(value As StringProperty)
							_ApartmentInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The single-line address hint comes after the separate address parts in
					''' display order, at 16, and its icon follows at 17.
					''' </summary>
					<OrdinalAttribute(16)>
					<IDAttribute("{6B67D519-A87E-477B-A16F-D9A93B39DB67}")>
					<CaptionAttribute("Address Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property AddressInputFieldHint As StringProperty
						Get
							' The single-line address hint is independent of the six part hints
							' above it. Setting it does not fill, clear or combine any of them,
							' because the setter touches only its own field.
							Return _AddressInputFieldHint
						End Get
						Set(value As StringProperty)
							_AddressInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' Image settings carry TagAttribute("DPI") and the string hints do not. A new
					''' icon setting keeps the same attribute set as its neighbours: ordinal, ID,
					''' caption, the DPI tag and access.
					''' </summary>
					<OrdinalAttribute(17)>
					<IDAttribute("{9318DBAF-D61C-4DB6-8D7C-107259F6BF47}")>
					<CaptionAttribute("Address Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property AddressInputFieldIcon As ImageProperty
						Get
							' The getter does not consult the DPI tag. The ImageProperty comes
							' back exactly as it was last assigned.
							Return _AddressInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_AddressInputFieldIcon = value
						End Set
					End Property

					''' <summary>
					''' From 18 through 49, settings pair up, with an even ordinal for the
					''' StringProperty and the next odd one for its ImageProperty. Ordinal 26, the
					''' show icon, is the one even ordinal that holds an image, and 27 keeps the
					''' parity for the pairs after it.
					''' </summary>
					<OrdinalAttribute(18)>
					<IDAttribute("{3A17EE2D-A9C4-481E-A0F9-7DD44663394E}")>
					<CaptionAttribute("Phone Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PhoneInputFieldHint As StringProperty
						Get
							Return _PhoneInputFieldHint
						End Get
						Set(value As StringProperty)
							_PhoneInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The DPI tag marks ImageProperty settings only: all 18 icon properties carry
					''' it, and none of the 22 string properties does.
					''' </summary>
					<OrdinalAttribute(19)>
					<IDAttribute("{BB1233EB-E5D2-471B-B8BC-568B9CEB68D5}")>
					<CaptionAttribute("Phone Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PhoneInputFieldIcon As ImageProperty
						Get
							Return _PhoneInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_PhoneInputFieldIcon = value
						End Set
					End Property

					''' <summary>
					''' The confirmation code hint and icon, at 20 and 21, come straight after the
					''' phone pair in display order.
					''' </summary>
					<OrdinalAttribute(20)>
					<IDAttribute("{D960237C-4DB0-44EB-8A35-EB5E9BB27E85}")>
					<CaptionAttribute("Confirmation Code Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ConfirmationCodeInputFieldHint As StringProperty
						Get
							Return _ConfirmationCodeInputFieldHint
						End Get
						Set(value As StringProperty)
							_ConfirmationCodeInputFieldHint = value
						End Set
					End Property

					<OrdinalAttribute(21)>
					<IDAttribute("{25EAAAB0-4E61-4C50-9DEE-95BDAFEE7342}")>
					<CaptionAttribute("Confirmation Code Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ConfirmationCodeInputFieldIcon As ImageProperty
						Get
							Return _ConfirmationCodeInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_ConfirmationCodeInputFieldIcon = value
						End Set
					End Property

					<OrdinalAttribute(22)>
					<IDAttribute("{A2DEFC75-0CD9-4DF4-B52E-5100A63616D8}")>
					<CaptionAttribute("Email Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property EmailInputFieldHint As StringProperty
						Get
							Return _EmailInputFieldHint
						End Get
						Set(value As StringProperty)
							_EmailInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The email icon at 23 follows its hint at 22. Across the whole node, ordinals
					''' rise by exactly one from 10 to 49, with no gaps or repeats.
					''' </summary>
					<OrdinalAttribute(23)>
					<IDAttribute("{F3DBE821-EC3F-4694-A083-4373D69DCBE2}")>
					<CaptionAttribute("Email Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property EmailInputFieldIcon As ImageProperty
						Get
							Return _EmailInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_EmailInputFieldIcon = value
						End Set
					End Property

					<OrdinalAttribute(24)>
					<IDAttribute("{A04592F3-EF41-4ED4-A7C1-9DDD5AEED377}")>
					<CaptionAttribute("Password Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PasswordInputFieldHint As StringProperty
						Get
							Return _PasswordInputFieldHint
						End Get
						Set(value As StringProperty)
							_PasswordInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The password icon at 25 is the field's own icon. The show and hide icons
					''' that follow are separate settings and do not replace or alter it.
					''' </summary>
					<OrdinalAttribute(25)>
					<IDAttribute("{65771D11-08FF-411C-9C17-7AFEC9561F43}")>
					<CaptionAttribute("Password Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PasswordInputFieldIcon As ImageProperty
						Get
							Return _PasswordInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_PasswordInputFieldIcon = value
						End Set
					End Property

					''' <summary>
					''' The show and hide icons have no hint of their own. They sit between the
					''' password pair and the confirm-password pair in the ordinal sequence.
					''' </summary>
					<OrdinalAttribute(26)>
					<IDAttribute("{ED43CA67-CE8E-4652-AFD0-6EAA8EBCC83D}")>
					<CaptionAttribute("Password Input Show Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PasswordInputShowIcon As ImageProperty
						Get
							' The show icon at 26 is stored independently of the hide icon at 27.
							' Nothing here swaps between them or requires both to be set before
							' either is read.
							Return _PasswordInputShowIcon
						End Get
						Set(value As ImageProperty)
							_PasswordInputShowIcon = value
						End Set
					End Property

					<OrdinalAttribute(27)>
					<IDAttribute("{FA4DB8CA-1ADD-4EC9-9956-34D88D25EB1C}")>
					<CaptionAttribute("Password Input Hide Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PasswordInputHideIcon As ImageProperty
						Get
							' Reading the hide icon does not depend on the show icon, so either
							' can be Nothing while the other holds an image.
							Return _PasswordInputHideIcon
						End Get
						Set(value As ImageProperty)
							_PasswordInputHideIcon = value
						End Set
					End Property

					''' <summary>
					''' Confirm-password at 28 and 29 returns to the hint-then-icon pattern right
					''' after the two toggle icons.
					''' </summary>
					<OrdinalAttribute(28)>
					<IDAttribute("{4C979FB9-5795-4990-874A-28B1741EF52A}")>
					<CaptionAttribute("Confirm Password Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ConfirmPasswordInputFieldHint As StringProperty
						Get
							Return _ConfirmPasswordInputFieldHint
						End Get
						Set(value As StringProperty)
							_ConfirmPasswordInputFieldHint = value
						End Set
					End Property

					<OrdinalAttribute(29)>
					<IDAttribute("{95A7BDAB-1CBA-4255-99A8-FB956ACBFDDC}")>
					<CaptionAttribute("Confirm Password Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ConfirmPasswordInputFieldIcon As ImageProperty
						Get
							Return _ConfirmPasswordInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_ConfirmPasswordInputFieldIcon = value
						End Set
					End Property

					''' <summary>
					''' The credit card settings take ordinals 30 to 33: the number hint and icon
					''' first, then the expiration hint and icon.
					''' </summary>
					<OrdinalAttribute(30)>
					<IDAttribute("{8119B924-1AD0-43FE-843D-22EFD17340EC}")>
					<CaptionAttribute("Credit Card Number Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property CreditCardNumberInputFieldHint As StringProperty
						Get
							Return _CreditCardNumberInputFieldHint
						End Get
						Set(value As StringProperty)
							_CreditCardNumberInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The number icon at 31 keeps "Number" in its name, while the expiration icon
					''' at 33 does not, even though both hints contain it.
					''' </summary>
					<OrdinalAttribute(31)>
					<IDAttribute("{0C0F90FE-A1CF-423E-82C7-51141381569A}")>
					<CaptionAttribute("Credit Card Number Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property CreditCardNumberInputFieldIcon As ImageProperty
						Get
							Return _CreditCardNumberInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_CreditCardNumberInputFieldIcon = value
						End Set
					End Property


					''' <summary>
					''' Code that binds to this setting by property name must use
					''' CreditCardNumberExpirationInputFieldHint exactly as written, because the
					''' caption text does not match it.
					''' </summary>
					<OrdinalAttribute(32)>
					<IDAttribute("{CE66F729-99C3-4E51-91B2-62C3821425AC}")>
					<CaptionAttribute("Credit Card Expiration Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property CreditCardNumberExpirationInputFieldHint As StringProperty
						Get
							' The expiration hint reads and writes the field spelled with
							' "Number", matching this property rather than the icon field below
							' it.
							Return _CreditCardNumberExpirationInputFieldHint
						End Get
						Set(value As StringProperty)
							_CreditCardNumberExpirationInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' This icon's property name leaves out "Number", so it does not mirror the
					''' name of the hint above it. Lookups by name need each spelling exactly as
					''' written.
					''' </summary>
					<OrdinalAttribute(33)>
					<IDAttribute("{79DCF91A-9122-4001-B883-F08A28F51F20}")>
					<CaptionAttribute("Credit Card Expiration Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property CreditCardExpirationInputFieldIcon As ImageProperty
						Get
							Return _CreditCardExpirationInputFieldIcon
						End Get
						Set(value As ImageProperty)
							' The expiration icon stores into _CreditCardExpirationInputFieldIcon,
							' the field without "Number", in line with its property name.
							_CreditCardExpirationInputFieldIcon = value
						End Set
					End Property

					''' <summary>
					''' The billing postal code pair at 34 and 35 is separate from the postal code
					''' hint at 13, so each can carry its own text.
					''' </summary>
					<OrdinalAttribute(34)>
					<IDAttribute("{A10698F9-73A5-476A-84FB-E3CBEDBC20A5}")>
					<CaptionAttribute("Billing Postal Code Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property BillingPostalCodeInputFieldHint As StringProperty
						Get
							Return _BillingPostalCodeInputFieldHint
						End Get
						Set(value As StringProperty)
							_BillingPostalCodeInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The billing postal code icon at 35 carries the DPI tag and ReadWrite access,
					''' the same as every other icon in the node.
					''' </summary>
					<OrdinalAttribute(35)>
					<IDAttribute("{CC34E1AC-74DF-42B1-9915-65498E9AD1F2}")>
					<CaptionAttribute("Billing Postal Code Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property BillingPostalCodeInputFieldIcon As ImageProperty
						Get
							Return _BillingPostalCodeInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_BillingPostalCodeInputFieldIcon = value
						End Set
					End Property

					''' <summary>
					''' Referral code at 36 and 37 and promo code at 38 and 39 are separate pairs
					''' with separate fields, so changing one never alters the other.
					''' </summary>
					<OrdinalAttribute(36)>
					<IDAttribute("{1B2879F5-3FA9-4DCE-8AFF-98750B1AD43A}")>
					<CaptionAttribute("Referral Code Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ReferralCodeInputFieldHint As StringProperty
						Get
							Return _ReferralCodeInputFieldHint
						End Get
						Set(value As StringProperty)
							_ReferralCodeInputFieldHint = value
						End Set
					End Property

					<OrdinalAttribute(37)>
					<IDAttribute("{31CF8C91-8FAB-4812-AEAD-3E1A50A562BF}")>
					<CaptionAttribute("Referral Code Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ReferralCodeInputFieldIcon As ImageProperty
						Get
							Return _ReferralCodeInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_ReferralCodeInputFieldIcon = value
						End Set
					End Property

					<OrdinalAttribute(38)>
					<IDAttribute("{1FBA6F52-A46E-4325-8073-DB34CBBB07D0}")>
					<CaptionAttribute("Promo Code Input Field Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PromoCodeInputFieldHint As StringProperty
						Get
							Return _PromoCodeInputFieldHint
						End Get
						Set(value As StringProperty)
							_PromoCodeInputFieldHint = value
						End Set
					End Property

					''' <summary>
					''' The promo code icon at 39 closes the run of captions containing "Input
					''' Field". The switch caption at 40 is the first setting after that run.
					''' </summary>
					<OrdinalAttribute(39)>
					<IDAttribute("{677315B0-25EA-456F-8B6B-9F1ACBAFD776}")>
					<CaptionAttribute("Promo Code Input Field Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property PromoCodeInputFieldIcon As ImageProperty
						Get
							Return _PromoCodeInputFieldIcon
						End Get
						Set(value As ImageProperty)
							_PromoCodeInputFieldIcon = value
						End Set
					End Property

					''' <summary>
					''' This string is labelled a switch caption rather than an input hint, but it
					''' is stored in the same StringProperty type and paired with its icon at 41
					''' like the other fields.
					''' </summary>
					<OrdinalAttribute(40)>
					<IDAttribute("{D654D8F1-C4C2-416E-9311-6F06AF59EEF6}")>
					<CaptionAttribute("Text Notification Switch Caption")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property TextNotificationSwitchCaption As StringProperty
						Get
							' Returns only the switch caption as stored. Nothing in this node
							' holds the switch's on or off state; it holds only the caption and
							' the icon.
							Return _TextNotificationSwitchCaption
						End Get
						Set(value As StringProperty)
							_TextNotificationSwitchCaption = value
						End Set
					End Property

					<OrdinalAttribute(41)>
					<IDAttribute("{4A5F8558-CEF7-4FF3-85C0-86E189A10107}")>
					<CaptionAttribute("Text Notification Switch Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property TextNotificationSwitchIcon As ImageProperty
						Get
							Return _TextNotificationSwitchIcon
						End Get
						Set(value As ImageProperty)
							_TextNotificationSwitchIcon = value
						End Set
					End Property

					''' <summary>
					''' From here on the captions drop "Input Field", but each entry is still a hint
					''' and icon pair on consecutive ordinals.
					''' </summary>
					<OrdinalAttribute(42)>
					<IDAttribute("{DE5CCC17-205F-45A6-BD12-339278FE79AA}")>
					<CaptionAttribute("Service Type Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ServiceTypeHint As StringProperty
						Get
							' The service type hint at 42 and its icon at 43 sit between the text
							' notification switch and the locker settings.
							Return _ServiceTypeHint
						End Get
						Set(value As StringProperty)
							_ServiceTypeHint = value
						End Set
					End Property

					''' <summary>
					''' The caption "Service Type Icon" matches the property name once its spaces
					''' are removed, unlike the earlier Address2 and State/Province captions.
					''' </summary>
					<OrdinalAttribute(43)>
					<IDAttribute("{B9E150F4-2F79-4B5A-892A-F2A23F9F60DA}")>
					<CaptionAttribute("Service Type Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property ServiceTypeIcon As ImageProperty
						Get
							Return _ServiceTypeIcon
						End Get
						Set(value As ImageProperty)
							_ServiceTypeIcon = value
						End Set
					End Property

					''' <summary>
					''' The locker settings form three hint and icon pairs, for the locker, its PIN
					''' and its ID, at ordinals 44 to 49 in that order.
					''' </summary>
					<OrdinalAttribute(44)>
					<IDAttribute("{3F8E7169-5876-430F-931F-6F4053145C29}")>
					<CaptionAttribute("Locker Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property LockerHint As StringProperty
						Get
							' Each of the three locker pairs uses its own fields. When the PIN and
							' ID hints are unset, they do not fall back to this locker hint.
							Return _LockerHint
						End Get
						Set(value As StringProperty)
							_LockerHint = value
						End Set
					End Property

					<OrdinalAttribute(45)>
					<IDAttribute("{B83FFBF9-45DC-42A9-89DD-F09A684074F3}")>
					<CaptionAttribute("Locker Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property LockerIcon As ImageProperty
						Get
							Return _LockerIcon
						End Get
						Set(value As ImageProperty)
							_LockerIcon = value
						End Set
					End Property

					''' <summary>
					''' "PIN" and "ID" stay upper case in both the property names and the captions,
					''' so any name comparison that is case-sensitive needs that exact casing.
					''' </summary>
					<OrdinalAttribute(46)>
					<IDAttribute("{7E8E2DDA-808E-4C2A-A125-ED7579CC0E20}")>
					<CaptionAttribute("Locker PIN Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property LockerPINHint As StringProperty
						Get
							Return _LockerPINHint
						End Get
						Set(value As StringProperty)
							_LockerPINHint = value
						End Set
					End Property

					''' <summary>
					''' The locker PIN icon at 47 belongs with the PIN hint at 46 and is independent
					''' of the locker icon at 45.
					''' </summary>
					<OrdinalAttribute(47)>
					<IDAttribute("{89EC1133-49E1-418D-907A-01F6130110E7}")>
					<CaptionAttribute("Locker PIN Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property LockerPINIcon As ImageProperty
						Get
							Return _LockerPINIcon
						End Get
						Set(value As ImageProperty)
							_LockerPINIcon = value
						End Set
					End Property

					''' <summary>
					''' The locker ID hint at 48 is the last StringProperty setting in the node;
					''' only the ID icon follows it.
					''' </summary>
					<OrdinalAttribute(48)>
					<IDAttribute("{CB53AD19-86B0-4D2E-BC34-3C2486BA1986}")>
					<CaptionAttribute("Locker ID Hint")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property LockerIDHint As StringProperty
						Get
							Return _LockerIDHint
						End Get
						Set(value As StringProperty)
							_LockerIDHint = value
						End Set
					End Property

					''' <summary>
					''' This is the highest ordinal in the node, so a setting appended after it
					''' would take 50 to keep display order matching declaration order.
					''' </summary>
					<OrdinalAttribute(49)>
					<IDAttribute("{72994946-2909-40C1-963E-8FC5626EE39F}")>
					<CaptionAttribute("Locker ID Icon")>
					<TagAttribute("DPI")>
					<AccessAttribute(AccessLevel.ReadWrite)>
					Public Property LockerIDIcon As ImageProperty
						Get
							' Returns the last icon in the node. Like the other icons, it carries
							' the DPI tag and ReadWrite access, and nothing here reads the tag.
							Return _LockerIDIcon
						End Get
						Set(value As ImageProperty)
							' The last setter in the node, like the other 39, only stores the
							' value and triggers nothing else in this class.
							_LockerIDIcon = value
						End Set
					End Property

				End Class

			End Class

		End Class

	End Class

End Namespace
