' Declares, nested inside the AppSettings and ViewSettingsNode partial classes, the locker
' drop-off group of view settings as a MetaStoreContainer subclass holding nine image settings
' followed by thirty-three text settings. Every property is a plain pair that reads and writes one
' private field, so no validation, defaulting, conversion or change signalling happens in this
' code. Each property also carries Ordinal, ID, Caption and Access attributes, and the image ones
' add a Tag, giving a reader of the container a fixed order, a GUID string, a display label and an
' access level per setting. Nothing here depends on the order in which properties are set.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
	Inherits MetaStoreContainer

	Partial Public Class ViewSettingsNode
		Inherits MetaStoreContainer

		Partial Public Class ViewSettingsLockerDropOffNode
			Inherits SPOT.AppFramework.MetaStoreContainer

			''' <summary>
			''' Backing field for the first image setting; it has no initializer, so until something
			''' assigns the property its getter returns the default value of ImageProperty.
			''' </summary>
			Private _LockerListIcon As ImageProperty
			''' <summary>
			''' Ordinals in this file start at 4 and the image settings occupy 4 through 12 in
			''' declaration order; all nine image properties, and only they, carry Tag("DPI").
			''' </summary>
			<Ordinal(4), ID("{F1C65B40-4345-45C3-9F2A-284B9D482DEF}"), Caption("Locker List Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerListIcon() As ImageProperty
				Get
					' Returns the stored object itself, so a caller that changes it changes what
					' every later read of this property sees.
					Return _LockerListIcon
				End Get
				Set(value As ImageProperty)
					' Assignment replaces the field outright with no check, so assigning Nothing
					' is stored as is and read back as is.
					_LockerListIcon = value
				End Set
			End Property

			''' <summary>
			''' Second image setting, with the same plain field-backed pattern as the one above.
			''' </summary>
			Private _LockerScanIcon As ImageProperty
			''' <summary>
			''' The ID attribute holds a literal GUID string distinct from every other ID in this
			''' class; renaming the property does not change it, because attribute arguments are
			''' independent of the member name.
			''' </summary>
			<Ordinal(5), ID("{38BB549F-5171-493F-AF1F-213F26B5311C}"), Caption("Locker Scan Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerScanIcon() As ImageProperty
				Get
					Return _LockerScanIcon
				End Get
				Set(value As ImageProperty)
					_LockerScanIcon = value
				End Set
			End Property

			''' <summary>
			''' Third image setting; like every property here, it has no logic beyond the field read
			''' and write.
			''' </summary>
			Private _LockerLocationIcon As ImageProperty
			''' <summary>
			''' Ordinal 6 follows 5 above; when a property is added, its ordinal should be placed
			''' relative to these values rather than taken from its line position.
			''' </summary>
			<Ordinal(6), ID("{84BEA170-9CEC-4746-80BF-239DCF2174A8}"), Caption("Locker Location Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerLocationIcon() As ImageProperty
				Get
					Return _LockerLocationIcon
				End Get
				Set(value As ImageProperty)
					_LockerLocationIcon = value
				End Set
			End Property

			''' <summary>
			''' Fourth image setting.
			''' </summary>
			Private _LockerBankPinIcon As ImageProperty
			''' <summary>
			''' Caption is display text for this setting and has no effect on how the getter or
			''' setter behave.
			''' </summary>
			<Ordinal(7), ID("{765D1E1E-3354-4598-9EB0-D61C0C1477BA}"), Caption("Locker Bank Pin Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerBankPinIcon() As ImageProperty
				Get
					Return _LockerBankPinIcon
				End Get
				Set(value As ImageProperty)
					_LockerBankPinIcon = value
				End Set
			End Property


			''' <summary>
			''' Checked and unchecked icons are two independent fields; the code does not keep them
			''' in step, so each must be assigned on its own.
			''' </summary>
			Private _LockerBankCheckedIcon As ImageProperty
			''' <summary>
			''' Ordinal 8 sits between the pin icon at 7 and the unchecked icon at 9.
			''' </summary>
			<Ordinal(8), ID("{38B372F4-CBE1-426E-BBD1-47D0FC63C6D2}"), Caption("Locker Bank Checked Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerBankCheckedIcon() As ImageProperty
				Get
					Return _LockerBankCheckedIcon
				End Get
				Set(value As ImageProperty)
					_LockerBankCheckedIcon = value
				End Set
			End Property

			''' <summary>
			''' Counterpart of the checked icon; leaving it unassigned leaves it at its default
			''' value even when the checked icon is set.
			''' </summary>
			Private _LockerBankUncheckedIcon As ImageProperty
			<Ordinal(9), ID("{F0624E6F-B227-4E04-BA36-6253C2DA1B30}"), Caption("Locker Bank Unchecked Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerBankUncheckedIcon() As ImageProperty
				Get
					Return _LockerBankUncheckedIcon
				End Get
				Set(value As ImageProperty)
					_LockerBankUncheckedIcon = value
				End Set
			End Property

			''' <summary>
			''' Route icon setting, stored and returned unchanged.
			''' </summary>
			Private _LockerBankRouteIcon As ImageProperty
			<Ordinal(10), ID("{CC2AD222-6CCC-43AB-B4F0-B58F54CAB430}"), Caption("Locker Bank Route Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerBankRouteIcon() As ImageProperty
				Get
					Return _LockerBankRouteIcon
				End Get
				Set(value As ImageProperty)
					_LockerBankRouteIcon = value
				End Set
			End Property

			''' <summary>
			''' Lockers icon setting; a text setting with a matching caption appears later at
			''' ordinal 17.
			''' </summary>
			Private _LockerBankLockersIcon As ImageProperty
			<Ordinal(11), ID("{0A9B88DB-CBD3-455B-A91B-E6BF53B2FC01}"), Caption("Locker Bank Lockers Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerBankLockersIcon() As ImageProperty
				Get
					Return _LockerBankLockersIcon
				End Get
				Set(value As ImageProperty)
					_LockerBankLockersIcon = value
				End Set
			End Property

			''' <summary>
			''' Last image setting; the next ordinal, 13, starts the text settings.
			''' </summary>
			Private _LockerBankPrivateIcon As ImageProperty
			''' <summary>
			''' Ordinal 12 closes the run of DPI-tagged image settings.
			''' </summary>
			<Ordinal(12), ID("{FD25C341-F4FD-453B-B0B0-75A009A95BB6}"), Caption("Locker Bank Private Icon"), Tag("DPI"), Access(AccessLevel.Configuration)>
			Public Property LockerBankPrivateIcon() As ImageProperty
				Get
					Return _LockerBankPrivateIcon
				End Get
				Set(value As ImageProperty)
					_LockerBankPrivateIcon = value
				End Set
			End Property

			''' <summary>
			''' From here on every property is a StringProperty; none of these carries a Tag
			''' attribute.
			''' </summary>
			Private _PlaceLockerOrderTitle As StringProperty
			''' <summary>
			''' Access(AccessLevel.Configuration) appears on every property in this class, images
			''' and text alike.
			''' </summary>
			<Ordinal(13), ID("{0430A338-B714-4EFE-83D8-5AA6442F92E3}"), Caption("Place Locker Order Title"), Access(AccessLevel.Configuration)>
			Public Property PlaceLockerOrderTitle() As StringProperty
				Get
					Return _PlaceLockerOrderTitle
				End Get
				Set(value As StringProperty)
					_PlaceLockerOrderTitle = value
				End Set
			End Property

			''' <summary>
			''' The name and caption keep the spelling Scaner; the caption is a literal, so
			''' correcting the property name would leave the caption text unchanged.
			''' </summary>
			Private _Option1UseScanerTitle As StringProperty
			''' <summary>
			''' Options 1, 2 and 3 take consecutive ordinals 14, 15 and 16, matching the numbers
			''' written into their captions.
			''' </summary>
			<Ordinal(14), ID("{4FE5BFED-8C41-4A2F-B9BA-63D8F31FFD42}"), Caption("Option 1: Use Scaner Title"), Access(AccessLevel.Configuration)>
			Public Property Option1UseScanerTitle() As StringProperty
				Get
					Return _Option1UseScanerTitle
				End Get
				Set(value As StringProperty)
					_Option1UseScanerTitle = value
				End Set
			End Property

			''' <summary>
			''' Second numbered option title.
			''' </summary>
			Private _Option2NeedNewLockerTitle As StringProperty
			<Ordinal(15), ID("{1BF02072-6F42-4D57-9816-F7DD2127D53D}"), Caption("Option 2: Need New Locker Title"), Access(AccessLevel.Configuration)>
			Public Property Option2NeedNewLockerTitle() As StringProperty
				Get
					Return _Option2NeedNewLockerTitle
				End Get
				Set(value As StringProperty)
					_Option2NeedNewLockerTitle = value
				End Set
			End Property

			''' <summary>
			''' Third numbered option title; the name and caption keep the spelling Resent.
			''' </summary>
			Private _Option3UseResentLockerTitle As StringProperty
			<Ordinal(16), ID("{C1D1E0C0-469F-4A93-9843-C67F53C63D55}"), Caption("Option 3: Use Resent Locker Title"), Access(AccessLevel.Configuration)>
			Public Property Option3UseResentLockerTitle() As StringProperty
				Get
					Return _Option3UseResentLockerTitle
				End Get
				Set(value As StringProperty)
					_Option3UseResentLockerTitle = value
				End Set
			End Property

			''' <summary>
			''' Title text paired by caption with the lockers icon at ordinal 11.
			''' </summary>
			Private _LockerBankLockersTitle As StringProperty
			<Ordinal(17), ID("{C0575941-3FD8-442B-A800-3BF0CCF24D89}"), Caption("Locker Bank Lockers Title"), Access(AccessLevel.Configuration)>
			Public Property LockerBankLockersTitle() As StringProperty
				Get
					Return _LockerBankLockersTitle
				End Get
				Set(value As StringProperty)
					_LockerBankLockersTitle = value
				End Set
			End Property

			''' <summary>
			''' Title text paired by caption with the private icon at ordinal 12.
			''' </summary>
			Private _LockerBankPrivateTitle As StringProperty
			<Ordinal(18), ID("{3CFB5D48-D79E-4791-A288-FF4D11CE0E84}"), Caption("Locker Bank Private Title"), Access(AccessLevel.Configuration)>
			Public Property LockerBankPrivateTitle() As StringProperty
				Get
					Return _LockerBankPrivateTitle
				End Get
				Set(value As StringProperty)
					_LockerBankPrivateTitle = value
				End Set
			End Property

			''' <summary>
			''' Direction and distance titles take adjacent ordinals 19 and 20.
			''' </summary>
			Private _LockerBankDirectionTitle As StringProperty
			<Ordinal(19), ID("{AB673FFD-9ED2-44BF-BD87-B03996599C78}"), Caption("Locker Bank Direction Title"), Access(AccessLevel.Configuration)>
			Public Property LockerBankDirectionTitle() As StringProperty
				Get
					Return _LockerBankDirectionTitle
				End Get
				Set(value As StringProperty)
					_LockerBankDirectionTitle = value
				End Set
			End Property

			''' <summary>
			''' Distance title text, stored without any formatting or unit handling in this class.
			''' </summary>
			Private _LockerBankDistanceTitle As StringProperty
			<Ordinal(20), ID("{CC66458B-E09B-44E4-AB96-782AD43639C7}"), Caption("Locker Bank Distance Title"), Access(AccessLevel.Configuration)>
			Public Property LockerBankDistanceTitle() As StringProperty
				Get
					Return _LockerBankDistanceTitle
				End Get
				Set(value As StringProperty)
					_LockerBankDistanceTitle = value
				End Set
			End Property

			''' <summary>
			''' Title for interior directions; its not-specified companion follows at ordinal 22.
			''' </summary>
			Private _InteriorDirectionTitle As StringProperty
			<Ordinal(21), ID("{99F262A6-03B7-4263-B5DE-D46670625921}"), Caption("Interior Direction Title"), Access(AccessLevel.Configuration)>
			Public Property InteriorDirectionTitle() As StringProperty
				Get
					Return _InteriorDirectionTitle
				End Get
				Set(value As StringProperty)
					_InteriorDirectionTitle = value
				End Set
			End Property

			''' <summary>
			''' Separate field from the title above, so the two texts are set and read
			''' independently.
			''' </summary>
			Private _InteriorDirectionNotSpecified As StringProperty
			<Ordinal(22), ID("{69DC8FE2-EF91-49CD-BC25-17EC4A692E0B}"), Caption("Interior Direction Not Specified"), Access(AccessLevel.Configuration)>
			Public Property InteriorDirectionNotSpecified() As StringProperty
				Get
					Return _InteriorDirectionNotSpecified
				End Get
				Set(value As StringProperty)
					_InteriorDirectionNotSpecified = value
				End Set
			End Property

			''' <summary>
			''' The two tab titles take ordinals 23 and 24.
			''' </summary>
			Private _TabNearbyLockersTitle As StringProperty
			<Ordinal(23), ID("{0EEAB822-BFEB-4431-8B7E-7E225F8B7B5F}"), Caption("Tab Nearby Lockers Title"), Access(AccessLevel.Configuration)>
			Public Property TabNearbyLockersTitle() As StringProperty
				Get
					Return _TabNearbyLockersTitle
				End Get
				Set(value As StringProperty)
					_TabNearbyLockersTitle = value
				End Set
			End Property

			''' <summary>
			''' Favorite tab title, the second of the two tab captions.
			''' </summary>
			Private _TabFavoriteLockersTitle As StringProperty
			<Ordinal(24), ID("{F202A77B-A12E-4569-8DDA-BFCFB4CEF375}"), Caption("Tab Favorite Lockers Title"), Access(AccessLevel.Configuration)>
			Public Property TabFavoriteLockersTitle() As StringProperty
				Get
					Return _TabFavoriteLockersTitle
				End Get
				Set(value As StringProperty)
					_TabFavoriteLockersTitle = value
				End Set
			End Property

			''' <summary>
			''' The caption literal contains a slash; it is stored as ordinary text inside the
			''' attribute.
			''' </summary>
			Private _ScanEnterLockerIdButtonCaption As StringProperty
			<Ordinal(25), ID("{10774ACF-F52B-48A7-96FC-287DA52893BA}"), Caption("Scan/Enter Locker ID Button Caption"), Access(AccessLevel.Configuration)>
			Public Property ScanEnterLockerIdButtonCaption() As StringProperty
				Get
					Return _ScanEnterLockerIdButtonCaption
				End Get
				Set(value As StringProperty)
					_ScanEnterLockerIdButtonCaption = value
				End Set
			End Property

			''' <summary>
			''' Special instructions get a title here and a hint at the next ordinal, each in its
			''' own field.
			''' </summary>
			Private _SpecialInstructionsTitle As StringProperty
			<Ordinal(26), ID("{E184196D-A2A2-4718-8C68-7C05AAC3C135}"), Caption("Special Instructions Title"), Access(AccessLevel.Configuration)>
			Public Property SpecialInstructionsTitle() As StringProperty
				Get
					Return _SpecialInstructionsTitle
				End Get
				Set(value As StringProperty)
					_SpecialInstructionsTitle = value
				End Set
			End Property

			''' <summary>
			''' Hint text for special instructions, read back exactly as assigned.
			''' </summary>
			Private _SpecialInstructionsHint As StringProperty
			<Ordinal(27), ID("{960F69BF-DA5D-4A99-8C33-6A336BEF4111}"), Caption("Special Instructions Hint"), Access(AccessLevel.Configuration)>
			Public Property SpecialInstructionsHint() As StringProperty
				Get
					Return _SpecialInstructionsHint
				End Get
				Set(value As StringProperty)
					_SpecialInstructionsHint = value
				End Set
			End Property

			''' <summary>
			''' The manual entry group covers ordinals 28 through 32: a button caption, title, hint,
			''' examples title and examples codes.
			''' </summary>
			Private _ManualEntryButtonCaption As StringProperty
			<Ordinal(28), ID("{D9FC1D42-8066-4755-870F-B018A6C02728}"), Caption("Manual Entry Button Caption"), Access(AccessLevel.Configuration)>
			Public Property ManualEntryButtonCaption() As StringProperty
				Get
					Return _ManualEntryButtonCaption
				End Get
				Set(value As StringProperty)
					_ManualEntryButtonCaption = value
				End Set
			End Property

			''' <summary>
			''' Title for manual entry.
			''' </summary>
			Private _ManualEntryTitle As StringProperty
			<Ordinal(29), ID("{B6FF48B9-0B9B-45DE-8F41-56134784C436}"), Caption("Manual Entry Title"), Access(AccessLevel.Configuration)>
			Public Property ManualEntryTitle() As StringProperty
				Get
					Return _ManualEntryTitle
				End Get
				Set(value As StringProperty)
					_ManualEntryTitle = value
				End Set
			End Property

			''' <summary>
			''' Hint for manual entry.
			''' </summary>
			Private _ManualEntryHint As StringProperty
			<Ordinal(30), ID("{355957F3-14E0-4150-B639-DBF3539F6C7C}"), Caption("Manual Entry Hint"), Access(AccessLevel.Configuration)>
			Public Property ManualEntryHint() As StringProperty
				Get
					Return _ManualEntryHint
				End Get
				Set(value As StringProperty)
					_ManualEntryHint = value
				End Set
			End Property

			''' <summary>
			''' Title shown above the example codes that follow at ordinal 32.
			''' </summary>
			Private _ManualEntryExamplesTitle As StringProperty
			<Ordinal(31), ID("{7663BECA-C7A3-47CE-9119-944CC6E32C6F}"), Caption("Manual Entry Examples Title"), Access(AccessLevel.Configuration)>
			Public Property ManualEntryExamplesTitle() As StringProperty
				Get
					Return _ManualEntryExamplesTitle
				End Get
				Set(value As StringProperty)
					_ManualEntryExamplesTitle = value
				End Set
			End Property

			''' <summary>
			''' Example codes are held as one StringProperty, not a list, so any splitting into
			''' separate codes is not done in this class.
			''' </summary>
			Private _ManualEntryExamplesCodes As StringProperty
			<Ordinal(32), ID("{97ABF122-D4D3-4440-B7EB-7DD551D76AEB}"), Caption("Manual Entry Examples Codes"), Access(AccessLevel.Configuration)>
			Public Property ManualEntryExamplesCodes() As StringProperty
				Get
					Return _ManualEntryExamplesCodes
				End Get
				Set(value As StringProperty)
					_ManualEntryExamplesCodes = value
				End Set
			End Property

			''' <summary>
			''' The locker location title takes ordinal 33, the first of a run of locker detail
			''' texts that ends at 38.
			''' </summary>
			Private _LockerLocationTitle As StringProperty
			<Ordinal(33), ID("{49ED3562-E40F-41A6-9729-480CA3BF7FAB}"), Caption("Locker Location Title"), Access(AccessLevel.Configuration)>
			Public Property LockerLocationTitle() As StringProperty
				Get
					Return _LockerLocationTitle
				End Get
				Set(value As StringProperty)
					_LockerLocationTitle = value
				End Set
			End Property

			''' <summary>
			''' Instructions title and its not-specified text (ordinal 35) are separate settings.
			''' </summary>
			Private _LockerInstructionsTitle As StringProperty
			<Ordinal(34), ID("{5042B5BA-75B4-4634-A94E-5470B8CD0F46}"), Caption("Locker Instructions Title"), Access(AccessLevel.Configuration)>
			Public Property LockerInstructionsTitle() As StringProperty
				Get
					Return _LockerInstructionsTitle
				End Get
				Set(value As StringProperty)
					_LockerInstructionsTitle = value
				End Set
			End Property

			''' <summary>
			''' Text for the case where no locker instructions are given; this class only stores it.
			''' </summary>
			Private _LockerInstructionsNotSpecified As StringProperty
			<Ordinal(35), ID("{9351895F-18F9-4B03-94DA-89B1AD7A8BCC}"), Caption("Locker Instructions Not Specified"), Access(AccessLevel.Configuration)>
			Public Property LockerInstructionsNotSpecified() As StringProperty
				Get
					Return _LockerInstructionsNotSpecified
				End Get
				Set(value As StringProperty)
					_LockerInstructionsNotSpecified = value
				End Set
			End Property

			''' <summary>
			''' Distinct from the interior direction title at ordinal 21; each has its own field, ID
			''' and caption.
			''' </summary>
			Private _LockerInteriorDirectionTitle As StringProperty
			<Ordinal(36), ID("{63ADD2C2-04B6-4F41-B1E8-8D56B609F385}"), Caption("Locker Interior Direction Title"), Access(AccessLevel.Configuration)>
			Public Property LockerInteriorDirectionTitle() As StringProperty
				Get
					Return _LockerInteriorDirectionTitle
				End Get
				Set(value As StringProperty)
					_LockerInteriorDirectionTitle = value
				End Set
			End Property

			''' <summary>
			''' The property name spells Dropoff while the caption spells Drop Off; only the code
			''' name is used to access it in code.
			''' </summary>
			Private _LockerDropoffInstructionsTitle As StringProperty
			<Ordinal(37), ID("{2A384F65-AC08-4F6C-8FD4-7348026F9CF9}"), Caption("Locker Drop Off Instructions Title"), Access(AccessLevel.Configuration)>
			Public Property LockerDropoffInstructionsTitle() As StringProperty
				Get
					Return _LockerDropoffInstructionsTitle
				End Get
				Set(value As StringProperty)
					_LockerDropoffInstructionsTitle = value
				End Set
			End Property

			''' <summary>
			''' Pickup instructions title, the last setting before the ordinal jump.
			''' </summary>
			Private _LockerPickupInstructionsTitle As StringProperty
			<Ordinal(38), ID("{8A2DBDEA-6085-4F48-924A-EC3D717F474D}"), Caption("Locker Pickup Instructions Title"), Access(AccessLevel.Configuration)>
			Public Property LockerPickupInstructionsTitle() As StringProperty
				Get
					Return _LockerPickupInstructionsTitle
				End Get
				Set(value As StringProperty)
					_LockerPickupInstructionsTitle = value
				End Set
			End Property

			''' <summary>
			''' Ordinals here go from 38 straight to 40, so a property's ordinal cannot be computed
			''' from its position in this file.
			''' </summary>
			Private _LockersBanksNotFoundMessage As StringProperty
			''' <summary>
			''' The property name begins LockersBanks while the caption reads Locker Banks; callers
			''' must use the name exactly as declared.
			''' </summary>
			<Ordinal(40), ID("{161ED1EC-81EB-48C9-973C-9B681D58C946}"), Caption("Locker Banks Not Found Message"), Access(AccessLevel.Configuration)>
			Public Property LockersBanksNotFoundMessage() As StringProperty
				Get
					Return _LockersBanksNotFoundMessage
				End Get
				Set(value As StringProperty)
					_LockersBanksNotFoundMessage = value
				End Set
			End Property

			''' <summary>
			''' Singular counterpart of the message above, with its own field, ordinal 41 and ID.
			''' </summary>
			Private _LockerBankNotFoundMessage As StringProperty
			<Ordinal(41), ID("{17F224E9-FD13-4448-A8A7-2BFDDFF41103}"), Caption("Locker Bank Not Found Message"), Access(AccessLevel.Configuration)>
			Public Property LockerBankNotFoundMessage() As StringProperty
				Get
					Return _LockerBankNotFoundMessage
				End Get
				Set(value As StringProperty)
					_LockerBankNotFoundMessage = value
				End Set
			End Property

			''' <summary>
			''' Locker ID view title starts the final group of ordinals, 42 through 46.
			''' </summary>
			Private _LockerIdViewTitle As StringProperty
			<Ordinal(42), ID("{194F1199-8160-4AD2-B3EB-94C1A74BF173}"), Caption("Locker ID View Title"), Access(AccessLevel.Configuration)>
			Public Property LockerIdViewTitle() As StringProperty
				Get
					Return _LockerIdViewTitle
				End Get
				Set(value As StringProperty)
					_LockerIdViewTitle = value
				End Set
			End Property

			''' <summary>
			''' Prompt text for the locker ID, stored as assigned.
			''' </summary>
			Private _LockerIdPromptMessage As StringProperty
			<Ordinal(43), ID("{15A4D220-999D-4258-8A91-EE506159D329}"), Caption("Locker ID Prompt Message"), Access(AccessLevel.Configuration)>
			Public Property LockerIdPromptMessage() As StringProperty
				Get
					Return _LockerIdPromptMessage
				End Get
				Set(value As StringProperty)
					_LockerIdPromptMessage = value
				End Set
			End Property

			''' <summary>
			''' Hint text for barcode scanning.
			''' </summary>
			Private _ScanBarcodeHintMessage As StringProperty
			<Ordinal(44), ID("{68E03E9B-D663-4988-A140-AC39D84586F8}"), Caption("Scan Barcode Hint Message"), Access(AccessLevel.Configuration)>
			Public Property ScanBarcodeHintMessage() As StringProperty
				Get
					Return _ScanBarcodeHintMessage
				End Get
				Set(value As StringProperty)
					_ScanBarcodeHintMessage = value
				End Set
			End Property

			''' <summary>
			''' Message for a locker that cannot be found, kept apart from the locker bank not-found
			''' messages at 40 and 41.
			''' </summary>
			Private _LockerNotFoundMessage As StringProperty
			<Ordinal(45), ID("{C860A765-A054-4A08-AE28-2E464E8305F2}"), Caption("Locker Not Found Message"), Access(AccessLevel.Configuration)>
			Public Property LockerNotFoundMessage() As StringProperty
				Get
					Return _LockerNotFoundMessage
				End Get
				Set(value As StringProperty)
					_LockerNotFoundMessage = value
				End Set
			End Property

			''' <summary>
			''' Final setting in this class at ordinal 46; like the others, it holds whatever
			''' StringProperty was last assigned, or the default value if none was.
			''' </summary>
			Private _LockerOccupiedMessage As StringProperty
			<Ordinal(46), ID("{43821F98-1573-4BFF-AE96-6F7F6C34A82D}"), Caption("Locker Occupied Message"), Access(AccessLevel.Configuration)>
			Public Property LockerOccupiedMessage() As StringProperty
				Get
					Return _LockerOccupiedMessage
				End Get
				Set(value As StringProperty)
					_LockerOccupiedMessage = value
				End Set
			End Property

		End Class

	End Class

End Class
End Namespace
