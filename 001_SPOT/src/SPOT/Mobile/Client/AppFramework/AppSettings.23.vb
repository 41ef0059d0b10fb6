' Declares, inside the nested AppSettings, ViewSettingsNode and ViewSettingsProfileNode partial
' classes, a block of profile-level settings. Each setting pairs a public property with a private
' backing field of type StringProperty or BooleanProperty. The accessors do no work of their own:
' a getter hands back whatever the field holds and a setter replaces it, with no validation,
' conversion or change notification at this level. Each property carries Ordinal, ID, Caption and
' Access attributes, which stay inert metadata until other code reads them through reflection. The
' ordinals run from 5 to 47 in declaration order, and every property here is marked
' AccessLevel.Public.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsProfileNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Ordinal(5) opens the run in this file, and each following property takes the next
            ''' integer, so source position and ordinal agree. Because the classes are Partial, this
            ''' member list merges at compile time with any other declaration of
            ''' ViewSettingsProfileNode. The compiler does not compare attribute arguments across
            ''' those parts, so a repeated Ordinal or ID value would not be reported as an error.
            ''' </summary>
            <Ordinal(5), ID("{EA7AB382-D7C4-4D5E-8CE9-2EB187A3833B}"), Caption("Address Title"), Access(AccessLevel.Public)>
            Public Property AddressTitle() As StringProperty
                Get
                    ' Returns the stored value directly. The field has no initializer, so until a
                    ' setter runs this yields the default value of StringProperty, which is
                    ' Nothing if StringProperty is a reference type.
                    Return _AddressTitle
                End Get
                Set(ByVal value As StringProperty)
                    ' Assignment replaces the field outright, with no comparison to the old value.
                    ' Assigning the same value twice, or assigning Nothing, is accepted without
                    ' complaint here.
                    _AddressTitle = value
                End Set
            End Property
            ''' <summary>
            ''' Backing store for AddressTitle. In this file only the two accessors above touch it,
            ''' so renaming it means editing both of them.
            ''' </summary>
            Private _AddressTitle As StringProperty

            ''' <summary>
            ''' The ID GUID is a literal kept apart from the property name, so renaming
            ''' AddressInvalidMessage leaves its ID unchanged. Each ID string in this file differs
            ''' from every other one.
            ''' </summary>
            <Ordinal(6), ID("{EDB36446-C160-4615-8C0B-203CDFEB66DE}"), Caption("Address Invalid Message"), Access(AccessLevel.Public)>
            Public Property AddressInvalidMessage() As StringProperty
                Get
                    Return _AddressInvalidMessage
                End Get
                Set(ByVal value As StringProperty)
                    _AddressInvalidMessage = value
                End Set
            End Property
            Private _AddressInvalidMessage As StringProperty

            ''' <summary>
            ''' AddressRequiredMessage, AddressSpecifyMessage and AddressSelectMessage take ordinals
            ''' 7, 8 and 9. All three are plain StringProperty slots, so nothing here decides which
            ''' text appears in which situation; that choice belongs to the code that reads them.
            ''' </summary>
            <Ordinal(7), ID("{6C69A835-70FC-4614-B64F-47C60602811A}"), Caption("Address Required Message"), Access(AccessLevel.Public)>
            Public Property AddressRequiredMessage() As StringProperty
                Get
                    Return _AddressRequiredMessage
                End Get
                Set(ByVal value As StringProperty)
                    _AddressRequiredMessage = value
                End Set
            End Property
            Private _AddressRequiredMessage As StringProperty

            <Ordinal(8), ID("{6DBD014E-83FD-47B2-8659-7C615D6EBA67}"), Caption("Address Specify Message"), Access(AccessLevel.Public)>
            Public Property AddressSpecifyMessage() As StringProperty
                Get
                    Return _AddressSpecifyMessage
                End Get
                Set(ByVal value As StringProperty)
                    _AddressSpecifyMessage = value
                End Set
            End Property
            Private _AddressSpecifyMessage As StringProperty

            <Ordinal(9), ID("{219C74BB-C16A-4B24-8D33-3E3CA997C6C9}"), Caption("Address Select Message"), Access(AccessLevel.Public)>
            Public Property AddressSelectMessage() As StringProperty
                Get
                    Return _AddressSelectMessage
                End Get
                Set(ByVal value As StringProperty)
                    _AddressSelectMessage = value
                End Set
            End Property
            Private _AddressSelectMessage As StringProperty

            ''' <summary>
            ''' This is the only caption here with a parenthesised suffix, yet the property is still
            ''' an unrestricted StringProperty. Nothing in these accessors limits the value to the
            ''' letters named in the caption, so any assigned value is stored as is.
            ''' </summary>
            <Ordinal(10), ID("{7FA19032-097A-45EC-91AA-D7B03BBC1A3E}"), Caption("Address Lookup Method (G/T)"), Access(AccessLevel.Public)>
            Public Property AddressLookupMethod() As StringProperty
                Get
                    Return _AddressLookupMethod
                End Get
                Set(ByVal value As StringProperty)
                    _AddressLookupMethod = value
                End Set
            End Property
            Private _AddressLookupMethod As StringProperty

            ''' <summary>
            ''' AddressInvalidMessageTitle (11) and AddressInvalidMessageBody (12) are separate from
            ''' AddressInvalidMessage (6). Each has its own field, so assigning one leaves the other
            ''' two unchanged.
            ''' </summary>
            <Ordinal(11), ID("{858A70B9-E1D1-4758-9E51-5C5E53E67599}"), Caption("Address Invalid Message Title"), Access(AccessLevel.Public)>
            Public Property AddressInvalidMessageTitle() As StringProperty
                Get
                    Return _AddressInvalidMessageTitle
                End Get
                Set(ByVal value As StringProperty)
                    _AddressInvalidMessageTitle = value
                End Set
            End Property
            Private _AddressInvalidMessageTitle As StringProperty

            <Ordinal(12), ID("{4644F30F-6004-4EAC-A81D-5BBFE42C7DD5}"), Caption("Address Invalid Message Body"), Access(AccessLevel.Public)>
            Public Property AddressInvalidMessageBody() As StringProperty
                Get
                    Return _AddressInvalidMessageBody
                End Get
                Set(ByVal value As StringProperty)
                    _AddressInvalidMessageBody = value
                End Set
            End Property
            Private _AddressInvalidMessageBody As StringProperty

            ''' <summary>
            ''' The billing block occupies ordinals 13 to 17 and the delivery block 18 to 22. For
            ''' example, inserting a billing setting after ordinal 17 while keeping the run gap-free
            ''' would move DeliveryAddressButtonCaption from 18 to 19, and each later ordinal up by
            ''' one, so 47 would become 48.
            ''' </summary>
            <Ordinal(13), ID("{DB3C8569-BB64-4AED-B680-FF0A39B699BD}"), Caption("Billing Address Button Caption"), Access(AccessLevel.Public)>
            Public Property BillingAddressButtonCaption() As StringProperty
                Get
                    Return _BillingAddressButtonCaption
                End Get
                Set(ByVal value As StringProperty)
                    _BillingAddressButtonCaption = value
                End Set
            End Property
            Private _BillingAddressButtonCaption As StringProperty

            <Ordinal(14), ID("{78929313-91BD-4F7F-BB3E-B2756A99AF3E}"), Caption("Billing Address Caption"), Access(AccessLevel.Public)>
            Public Property BillingAddressCaption() As StringProperty
                Get
                    Return _BillingAddressCaption
                End Get
                Set(ByVal value As StringProperty)
                    _BillingAddressCaption = value
                End Set
            End Property
            Private _BillingAddressCaption As StringProperty

            ''' <summary>
            ''' In the billing block the invalid-address title and body sit at 15 and 16, before the
            ''' select message at 17.
            ''' </summary>
            <Ordinal(15), ID("{058B67DC-E383-4570-93B6-8B582EA0D67E}"), Caption("Billing Address Invalid Message Title"), Access(AccessLevel.Public)>
            Public Property BillingAddressInvalidMessageTitle() As StringProperty
                Get
                    Return _BillingAddressInvalidMessageTitle
                End Get
                Set(ByVal value As StringProperty)
                    _BillingAddressInvalidMessageTitle = value
                End Set
            End Property
            Private _BillingAddressInvalidMessageTitle As StringProperty

            <Ordinal(16), ID("{F2CBB532-623A-4023-9C48-6579C3FACA39}"), Caption("Billing Address Invalid Message Body"), Access(AccessLevel.Public)>
            Public Property BillingAddressInvalidMessageBody() As StringProperty
                Get
                    Return _BillingAddressInvalidMessageBody
                End Get
                Set(ByVal value As StringProperty)
                    _BillingAddressInvalidMessageBody = value
                End Set
            End Property
            Private _BillingAddressInvalidMessageBody As StringProperty

            <Ordinal(17), ID("{BFA15672-6FD1-45C1-AA14-80B9C5B2363B}"), Caption("Billing Address Select Message"), Access(AccessLevel.Public)>
            Public Property BillingAddressSelectMessage() As StringProperty
                Get
                    Return _BillingAddressSelectMessage
                End Get
                Set(ByVal value As StringProperty)
                    _BillingAddressSelectMessage = value
                End Set
            End Property
            Private _BillingAddressSelectMessage As StringProperty

            ''' <summary>
            ''' The delivery properties match the billing ones name for name but not position for
            ''' position. BillingAddressSelectMessage is 17, yet DeliveryAddressSelectMessage is 20,
            ''' because the delivery block places the select message before its invalid title and
            ''' body (21 and 22). Code that pairs billing and delivery settings by ordinal offset
            ''' would therefore mismatch them.
            ''' </summary>
            <Ordinal(18), ID("{CD6EB340-CB0F-4431-B52F-D254D3C52460}"), Caption("Delivery Address Button Caption"), Access(AccessLevel.Public)>
            Public Property DeliveryAddressButtonCaption() As StringProperty
                Get
                    Return _DeliveryAddressButtonCaption
                End Get
                Set(ByVal value As StringProperty)
                    _DeliveryAddressButtonCaption = value
                End Set
            End Property
            Private _DeliveryAddressButtonCaption As StringProperty

            <Ordinal(19), ID("{F4FA9945-AE46-47F5-BC09-E8331B515218}"), Caption("Delivery Address Caption"), Access(AccessLevel.Public)>
            Public Property DeliveryAddressCaption() As StringProperty
                Get
                    Return _DeliveryAddressCaption
                End Get
                Set(ByVal value As StringProperty)
                    _DeliveryAddressCaption = value
                End Set
            End Property
            Private _DeliveryAddressCaption As StringProperty

            ''' <summary>
            ''' DeliveryAddressSelectMessage sits at 20, directly after the delivery caption at 19,
            ''' which is the reverse of the billing layout.
            ''' </summary>
            <Ordinal(20), ID("{68A33EA6-2A1D-4D4E-827A-C322BB1B4C3B}"), Caption("Delivery Address Select Message"), Access(AccessLevel.Public)>
            Public Property DeliveryAddressSelectMessage() As StringProperty
                Get
                    Return _DeliveryAddressSelectMessage
                End Get
                Set(ByVal value As StringProperty)
                    _DeliveryAddressSelectMessage = value
                End Set
            End Property
            Private _DeliveryAddressSelectMessage As StringProperty

            <Ordinal(21), ID("{009FE12C-5EE0-4AF9-A0D5-DC7E0B566F18}"), Caption("Delivery Address Invalid Message Title"), Access(AccessLevel.Public)>
            Public Property DeliveryAddressInvalidMessageTitle() As StringProperty
                Get
                    Return _DeliveryAddressInvalidMessageTitle
                End Get
                Set(ByVal value As StringProperty)
                    _DeliveryAddressInvalidMessageTitle = value
                End Set
            End Property
            Private _DeliveryAddressInvalidMessageTitle As StringProperty

            <Ordinal(22), ID("{9B2B7809-8C66-43F3-A730-3F3C1ED5ED9E}"), Caption("Delivery Address Invalid Message Body"), Access(AccessLevel.Public)>
            Public Property DeliveryAddressInvalidMessageBody() As StringProperty
                Get
                    Return _DeliveryAddressInvalidMessageBody
                End Get
                Set(ByVal value As StringProperty)
                    _DeliveryAddressInvalidMessageBody = value
                End Set
            End Property
            Private _DeliveryAddressInvalidMessageBody As StringProperty

            ''' <summary>
            ''' ValidateRouteAddressButtonCaption at 23 opens the route block, which runs to 29. No
            ''' member here links this caption to the route message properties that follow; each is
            ''' stored on its own.
            ''' </summary>
            <Ordinal(23), ID("{C0D59056-704F-43AE-9FA9-0646738646CB}"), Caption("Validate Route Address Button Caption"), Access(AccessLevel.Public)>
            Public Property ValidateRouteAddressButtonCaption() As StringProperty
                Get
                    Return _ValidateRouteAddressButtonCaption
                End Get
                Set(ByVal value As StringProperty)
                    _ValidateRouteAddressButtonCaption = value
                End Set
            End Property
            Private _ValidateRouteAddressButtonCaption As StringProperty


            ''' <summary>
            ''' The route messages come in Title/Body pairs at 24/25, 26/27 and 28/29, with the
            ''' title always on the even number. The blank lines around this block are layout only;
            ''' the sequence is carried by the Ordinal arguments.
            ''' </summary>
            <Ordinal(24), ID("{D6F60631-FEDD-4A8E-9644-5F21A850E911}"), Caption("Route Address Outside Delivery Area Message Title"), Access(AccessLevel.Public)>
            Public Property RouteAddressOutsideDeliveryAreaMessageTitle() As StringProperty
                Get
                    Return _RouteAddressOutsideDeliveryAreaMessageTitle
                End Get
                Set(ByVal value As StringProperty)
                    _RouteAddressOutsideDeliveryAreaMessageTitle = value
                End Set
            End Property
            Private _RouteAddressOutsideDeliveryAreaMessageTitle As StringProperty

            ''' <summary>
            ''' Caption is a display string kept independent of the property name, so editing one
            ''' leaves the other as it is. Only the property name is checked by the compiler.
            ''' </summary>
            <Ordinal(25), ID("{44E44C28-EE74-4BCB-9690-166F1CCD24FB}"), Caption("Route Address Outside Delivery Area Messsage Body"), Access(AccessLevel.Public)>
            Public Property RouteAddressOutsideDeliveryAreaMessageBody() As StringProperty
                Get
                    Return _RouteAddressOutsideDeliveryAreaMessageBody
                End Get
                Set(ByVal value As StringProperty)
                    _RouteAddressOutsideDeliveryAreaMessageBody = value
                End Set
            End Property
            Private _RouteAddressOutsideDeliveryAreaMessageBody As StringProperty

            ''' <summary>
            ''' The unable-to-assign pair, at 26 and 27, is separate from the outside-area pair at
            ''' 24 and 25. Setting one pair does not fill the other.
            ''' </summary>
            <Ordinal(26), ID("{B37857BF-60C1-4937-9050-D2E2C78EA1E3}"), Caption("Route Address Unable Assign Delivery Area Title"), Access(AccessLevel.Public)>
            Public Property RouteAddressUnableAssignDeliveryAreaTitle() As StringProperty
                Get
                    Return _RouteAddressUnableAssignDeliveryAreaTitle
                End Get
                Set(ByVal value As StringProperty)
                    _RouteAddressUnableAssignDeliveryAreaTitle = value
                End Set
            End Property
            Private _RouteAddressUnableAssignDeliveryAreaTitle As StringProperty


            <Ordinal(27), ID("{54844677-84C9-46BE-B5A9-DCC2C610A6DA}"), Caption("Route Address Unable Assign Delivery Area Body"), Access(AccessLevel.Public)>
            Public Property RouteAddressUnableAssignDeliveryAreaBody() As StringProperty
                Get
                    Return _RouteAddressUnableAssignDeliveryAreaBody
                End Get
                Set(ByVal value As StringProperty)
                    _RouteAddressUnableAssignDeliveryAreaBody = value
                End Set
            End Property
            Private _RouteAddressUnableAssignDeliveryAreaBody As StringProperty

            ''' <summary>
            ''' The route valid-message pair takes 28 and 29. It is the last route entry before the
            ''' retail pair begins at 30.
            ''' </summary>
            <Ordinal(28), ID("{5A6CE816-4B83-4846-BF55-6BFE698B5BEC}"), Caption("Route Address Valid Message Title"), Access(AccessLevel.Public)>
            Public Property RouteAddressValidMessageTitle() As StringProperty
                Get
                    Return _RouteAddressValidMessageTitle
                End Get
                Set(ByVal value As StringProperty)
                    _RouteAddressValidMessageTitle = value
                End Set
            End Property
            Private _RouteAddressValidMessageTitle As StringProperty

            <Ordinal(29), ID("{26E7AC24-6044-4145-98B4-1B64C777428F}"), Caption("Route Address Valid Message Body"), Access(AccessLevel.Public)>
            Public Property RouteAddressValidMessageBody() As StringProperty
                Get
                    Return _RouteAddressValidMessageBody
                End Get
                Set(ByVal value As StringProperty)
                    _RouteAddressValidMessageBody = value
                End Set
            End Property
            Private _RouteAddressValidMessageBody As StringProperty


            ''' <summary>
            ''' RetailAddressValidMessageTitle and RetailAddressValidMessageBody, at 30 and 31,
            ''' parallel the route valid pair at 28 and 29 but use separate fields. A retail text
            ''' therefore never falls back to the route text at this level; an unset retail slot
            ''' keeps its default even when the route slot is filled.
            ''' </summary>
            <Ordinal(30), ID("{94A21ABC-28E5-4528-AB0D-997512F970BE}"), Caption("Retail Address Valid Message Title"), Access(AccessLevel.Public)>
            Public Property RetailAddressValidMessageTitle() As StringProperty
                Get
                    Return _RetailAddressValidMessageTitle
                End Get
                Set(ByVal value As StringProperty)
                    _RetailAddressValidMessageTitle = value
                End Set
            End Property
            Private _RetailAddressValidMessageTitle As StringProperty

            <Ordinal(31), ID("{9A6C36C5-97A0-456A-92B9-05B481A07CC5}"), Caption("Retail Address Valid Message Body"), Access(AccessLevel.Public)>
            Public Property RetailAddressValidMessageBody() As StringProperty
                Get
                    Return _RetailAddressValidMessageBody
                End Get
                Set(ByVal value As StringProperty)
                    _RetailAddressValidMessageBody = value
                End Set
            End Property
            Private _RetailAddressValidMessageBody As StringProperty

            ''' <summary>
            ''' The special-instructions settings occupy 32 to 35: button caption, caption,
            ''' input-field hint and empty message. Each is an independent StringProperty.
            ''' </summary>
            <Ordinal(32), ID("{73A5043A-3D6C-420F-98AC-6D12DAEE650A}"), Caption("Special Instructions Button Caption"), Access(AccessLevel.Public)>
            Public Property SpecialInstructionsButtonCaption() As StringProperty
                Get
                    Return _SpecialInstructionsButtonCaption
                End Get
                Set(ByVal value As StringProperty)
                    _SpecialInstructionsButtonCaption = value
                End Set
            End Property
            Private _SpecialInstructionsButtonCaption As StringProperty

            <Ordinal(33), ID("{BE51817B-F07D-455B-9763-3B1DC801FE18}"), Caption("Special Instructions Caption"), Access(AccessLevel.Public)>
            Public Property SpecialInstructionsCaption() As StringProperty
                Get
                    Return _SpecialInstructionsCaption
                End Get
                Set(ByVal value As StringProperty)
                    _SpecialInstructionsCaption = value
                End Set
            End Property
            Private _SpecialInstructionsCaption As StringProperty

            ''' <summary>
            ''' The input-field hint at 34 is a separate slot from the caption at 33, so assigning
            ''' the caption leaves the hint at its default.
            ''' </summary>
            <Ordinal(34), ID("{3ACEB836-219C-4EDB-91A5-7D52BFA43C33}"), Caption("Special Instructions Input Field Hint"), Access(AccessLevel.Public)>
            Public Property SpecialInstructionsInputFieldHint() As StringProperty
                Get
                    Return _SpecialInstructionsInputFieldHint
                End Get
                Set(ByVal value As StringProperty)
                    _SpecialInstructionsInputFieldHint = value
                End Set
            End Property
            Private _SpecialInstructionsInputFieldHint As StringProperty

            ''' <summary>
            ''' SpecialInstructionsEmptyMessage at 35 closes the special-instructions block. No code
            ''' in this class checks whether any instruction text is actually empty; the property
            ''' only holds the message.
            ''' </summary>
            <Ordinal(35), ID("{336B9B76-BA17-4ABF-A1DE-C61DE96BB379}"), Caption("Special Instructions Empty Message"), Access(AccessLevel.Public)>
            Public Property SpecialInstructionsEmptyMessage() As StringProperty
                Get
                    Return _SpecialInstructionsEmptyMessage
                End Get
                Set(ByVal value As StringProperty)
                    _SpecialInstructionsEmptyMessage = value
                End Set
            End Property
            Private _SpecialInstructionsEmptyMessage As StringProperty

            ''' <summary>
            ''' RetailCustomerCaption (36) and DeliveryCustomerCaption (37) are adjacent but
            ''' independent. Assigning one leaves the other untouched.
            ''' </summary>
            <Ordinal(36), ID("{9872D94C-8186-4330-94C0-494801553A1A}"), Caption("Retail Customer Caption"), Access(AccessLevel.Public)>
            Public Property RetailCustomerCaption() As StringProperty
                Get
                    Return _RetailCustomerCaption
                End Get
                Set(ByVal value As StringProperty)
                    _RetailCustomerCaption = value
                End Set
            End Property
            Private _RetailCustomerCaption As StringProperty

            <Ordinal(37), ID("{5A370C1D-F78A-4907-A2D3-922BB0AEA6FE}"), Caption("Delivery Customer Caption"), Access(AccessLevel.Public)>
            Public Property DeliveryCustomerCaption() As StringProperty
                Get
                    Return _DeliveryCustomerCaption
                End Get
                Set(ByVal value As StringProperty)
                    _DeliveryCustomerCaption = value
                End Set
            End Property
            Private _DeliveryCustomerCaption As StringProperty

            ''' <summary>
            ''' HideRewardBalance is the only BooleanProperty among the 43 properties here; all the
            ''' others are StringProperty. Its accessors have no link to RewardBalanceCaption or
            ''' RewardPointsCaption at 39 and 40, so setting it does not clear or change those
            ''' captions.
            ''' </summary>
            <Ordinal(38), ID("{1F8F7D95-F086-4D98-AC70-7606BA6FFA59}"), Caption("Hide Reward Balance"), Access(AccessLevel.Public)>
            Public Property HideRewardBalance() As BooleanProperty
                Get
                    ' As with the string settings, this returns the field's default until a setter
                    ' assigns a BooleanProperty.
                    Return _HideRewardBalance
                End Get
                Set(ByVal value As BooleanProperty)
                    _HideRewardBalance = value
                End Set
            End Property
            ''' <summary>
            ''' Backing store for the flag. It has no initializer, so its starting state depends
            ''' only on the default of BooleanProperty.
            ''' </summary>
            Private _HideRewardBalance As BooleanProperty

            <Ordinal(39), ID("{DC059452-7E10-49E2-B3A5-66A7846F1E0E}"), Caption("Reward Balance Caption"), Access(AccessLevel.Public)>
            Public Property RewardBalanceCaption() As StringProperty
                Get
                    Return _RewardBalanceCaption
                End Get
                Set(ByVal value As StringProperty)
                    _RewardBalanceCaption = value
                End Set
            End Property
            Private _RewardBalanceCaption As StringProperty

            <Ordinal(40), ID("{640004FA-6FC2-45EF-977C-934B861B3E60}"), Caption("Reward Points Caption"), Access(AccessLevel.Public)>
            Public Property RewardPointsCaption() As StringProperty
                Get
                    Return _RewardPointsCaption
                End Get
                Set(ByVal value As StringProperty)
                    _RewardPointsCaption = value
                End Set
            End Property
            Private _RewardPointsCaption As StringProperty

            ''' <summary>
            ''' StarchPreferenceCaption (41) and FinishPreferenceCaption (42) are display captions
            ''' only. The stored preferences they label are not held in this class.
            ''' </summary>
            <Ordinal(41), ID("{ACD61F4A-4A57-476A-9A8F-FC72B152A94B}"), Caption("Starch Preference Caption"), Access(AccessLevel.Public)>
            Public Property StarchPreferenceCaption() As StringProperty
                Get
                    Return _StarchPreferenceCaption
                End Get
                Set(ByVal value As StringProperty)
                    _StarchPreferenceCaption = value
                End Set
            End Property
            Private _StarchPreferenceCaption As StringProperty

            <Ordinal(42), ID("{756ED14F-3400-4FA2-9B46-BC69F0F40B19}"), Caption("Finish Preference Caption"), Access(AccessLevel.Public)>
            Public Property FinishPreferenceCaption() As StringProperty
                Get
                    Return _FinishPreferenceCaption
                End Get
                Set(ByVal value As StringProperty)
                    _FinishPreferenceCaption = value
                End Set
            End Property
            Private _FinishPreferenceCaption As StringProperty

            ''' <summary>
            ''' The instruction captions run from 43 (pickup) through 44 (delivery) to 45
            ''' (cleaning), with the cleaning hint at 46. Only cleaning has a matching hint property
            ''' in this block.
            ''' </summary>
            <Ordinal(43), ID("{38A76BE9-EA9B-4C51-9114-3937563E047C}"), Caption("Pickup Instructions Caption"), Access(AccessLevel.Public)>
            Public Property PickupInstructionsCaption() As StringProperty
                Get
                    Return _PickupInstructionsCaption
                End Get
                Set(ByVal value As StringProperty)
                    _PickupInstructionsCaption = value
                End Set
            End Property
            Private _PickupInstructionsCaption As StringProperty

            <Ordinal(44), ID("{34AA943F-AD74-4F14-A7DD-F596CA5958F9}"), Caption("Delivery Instructions Caption"), Access(AccessLevel.Public)>
            Public Property DeliveryInstructionsCaption() As StringProperty
                Get
                    Return _DeliveryInstructionsCaption
                End Get
                Set(ByVal value As StringProperty)
                    _DeliveryInstructionsCaption = value
                End Set
            End Property
            Private _DeliveryInstructionsCaption As StringProperty

            <Ordinal(45), ID("{956615E1-A640-40E6-81E1-A8256CFFE283}"), Caption("Cleaning Instructions Caption"), Access(AccessLevel.Public)>
            Public Property CleaningInstructionsCaption() As StringProperty
                Get
                    Return _CleaningInstructionsCaption
                End Get
                Set(ByVal value As StringProperty)
                    _CleaningInstructionsCaption = value
                End Set
            End Property
            Private _CleaningInstructionsCaption As StringProperty

            ''' <summary>
            ''' CleaningInstructionsHint at 46 is stored apart from CleaningInstructionsCaption at
            ''' 45, following the same caption-and-hint split as the special-instructions pair at 33
            ''' and 34.
            ''' </summary>
            <Ordinal(46), ID("{E8A173A2-F218-44D7-9BD3-1872098A4810}"), Caption("Cleaning Instructions Hint"), Access(AccessLevel.Public)>
            Public Property CleaningInstructionsHint() As StringProperty
                Get
                    Return _CleaningInstructionsHint
                End Get
                Set(ByVal value As StringProperty)
                    _CleaningInstructionsHint = value
                End Set
            End Property
            Private _CleaningInstructionsHint As StringProperty

            ''' <summary>
            ''' Ordinal 47 ends the run in this file. A setting appended after it would take 48 to
            ''' keep the one-step sequence that starts at 5.
            ''' </summary>
            <Ordinal(47), ID("{C7B311A6-2ACE-4D94-B9A8-695DAC72B6F0}"), Caption("Add Credit Card Button Caption"), Access(AccessLevel.Public)>
            Public Property AddCreditCardButtonCaption() As StringProperty
                Get
                    Return _AddCreditCardButtonCaption
                End Get
                Set(ByVal value As StringProperty)
                    _AddCreditCardButtonCaption = value
                End Set
            End Property
            ''' <summary>
            ''' Last backing field in the class. Like the others, it is read and written in this
            ''' file only through its property's accessors.
            ''' </summary>
            Private _AddCreditCardButtonCaption As StringProperty


        End Class


    End Class

End Class
End Namespace
