' Defines default, configuration-level settings for two nested view-settings nodes inside
' AppSettings. The pricing node gets a Boolean flag for hiding item prices, with its default set
' by an inline initializer. The profile node gets a parameterless constructor. After the base
' MetaStoreContainer constructor runs, it assigns a fresh StringProperty or BooleanProperty to a
' long list of profile settings, each carrying its built-in English text or flag value. Three of
' those settings are declared here with attributes that tag each one with an ordinal, a GUID
' identifier, a display caption and Configuration access: the view title and the edit and save
' captions.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework

    Partial Public Class AppSettings
        Inherits SPOT.AppFramework.MetaStoreContainer


#Region "API View Models"

        Partial Public Class ViewSettingsNode
            Inherits SPOT.AppFramework.MetaStoreContainer

#Region "Shopping View Models"

            Partial Public Class ViewSettingsPricingNode
                Inherits SPOT.AppFramework.MetaStoreContainer

                ''' <summary>
                ''' This flag gets its default from an inline initializer, which VB runs for every
                ''' new instance right after the base constructor. The profile node below uses
                ''' explicit constructor assignments instead. The flag uses the two-argument
                ''' BooleanProperty constructor, while the profile flags pass a third False
                ''' argument. Its attributes give ordinal 27, a fixed GUID, the caption and
                ''' Configuration access.
                ''' </summary>
                <OrdinalAttribute(27), ID("{8E0A0FD9-18ED-479B-8DBF-812CF88157AC}"), Caption("Hide Item Prices"), Access(AccessLevel.Configuration)>
                Public Property HideItemPrices As BooleanProperty = New BooleanProperty(False, "")

            End Class

#End Region



#Region "Profile View Models"

            Partial Public Class ViewSettingsProfileNode
                Inherits SPOT.AppFramework.MetaStoreContainer

                ''' <summary>
                ''' Constructor
                ''' </summary> 
                Public Sub New()
                    ' The base constructor runs first, so every assignment below happens after
                    ' MetaStoreContainer's own initialisation has finished. Without this
                    ' constructor, the three properties declared at the end of this class would
                    ' stay Nothing, because they have no initializers.
                    MyBase.New()

                    ' Each setting receives its own new StringProperty, so no instance is shared
                    ' between settings or between two profile nodes. The first argument holds the
                    ' text, and the second and third are Nothing and False in every string
                    ' assignment here. To change a default, edit the literal in the matching line.
                    Me.ViewTitle = New StringProperty("Profile", Nothing, False)
                    Me.ProfileEditCaption = New StringProperty("Edit", Nothing, False)
                    Me.ProfileSaveCaption = New StringProperty("Save", Nothing, False)

                    ' The address group starts with generic messages for invalid, required and
                    ' unselected addresses. It ends with a title and body pair, which is the same
                    ' pattern the billing, delivery and route groups repeat.
                    Me.AddressTitle = New StringProperty("Address", Nothing, False)
                    Me.AddressInvalidMessage = New StringProperty("Address is invalid", Nothing, False)
                    Me.AddressRequiredMessage = New StringProperty("Address is required", Nothing, False)
                    Me.AddressSpecifyMessage = New StringProperty("Please enter your address", Nothing, False)
                    Me.AddressSelectMessage = New StringProperty("Please select your address", Nothing, False)
                    ' The lookup method is stored as the one-character string "T" rather than a
                    ' Boolean or enum. Its default can therefore only be changed by editing this
                    ' literal.
                    Me.AddressLookupMethod = New StringProperty("T", Nothing, False)
                    ' "Sorry!" is assigned here and again for the billing, delivery and route
                    ' alerts, each time as a separate instance. The titles therefore start out
                    ' identical but can be configured independently.
                    Me.AddressInvalidMessageTitle = New StringProperty("Sorry!", Nothing, False)
                    Me.AddressInvalidMessageBody = New StringProperty("We can't seem to locate your address.", Nothing, False)

                    ' Billing and delivery each get a button caption, a view caption, a selection
                    ' prompt and an invalid-address title and body. The two groups list these in a
                    ' slightly different order.
                    Me.BillingAddressButtonCaption = New StringProperty("BILLING", Nothing, False)
                    Me.BillingAddressCaption = New StringProperty("Billing Address", Nothing, False)
                    Me.BillingAddressInvalidMessageTitle = New StringProperty("Sorry!", Nothing, False)
                    Me.BillingAddressInvalidMessageBody = New StringProperty("We can't seem to locate your billing address.", Nothing, False)
                    Me.BillingAddressSelectMessage = New StringProperty("Please select your billing address", Nothing, False)

                    Me.DeliveryAddressButtonCaption = New StringProperty("DELIVERY", Nothing, False)
                    Me.DeliveryAddressCaption = New StringProperty("Delivery Address", Nothing, False)
                    Me.DeliveryAddressSelectMessage = New StringProperty("Please select your delivery address", Nothing, False)
                    Me.DeliveryAddressInvalidMessageTitle = New StringProperty("Sorry!", Nothing, False)
                    Me.DeliveryAddressInvalidMessageBody = New StringProperty("We can't seem to locate your delivery address.", Nothing, False)

                    ' The route group pairs each outcome with its own title and body. These
                    ' outcomes are outside the area, unable to assign an area, and valid.
                    Me.ValidateRouteAddressButtonCaption = New StringProperty("VALIDATE ADDRESS", Nothing, False)
                    Me.RouteAddressOutsideDeliveryAreaMessageTitle = New StringProperty("Sorry!", Nothing, False)
                    Me.RouteAddressOutsideDeliveryAreaMessageBody = New StringProperty("Your address is outside our pickup and delivery area.", Nothing, False)
                    Me.RouteAddressUnableAssignDeliveryAreaTitle = New StringProperty("Sorry!", Nothing, False)
                    ' This message is one long literal. Any rewording has to keep it as a single
                    ' string argument.
                    Me.RouteAddressUnableAssignDeliveryAreaBody = New StringProperty("We are unable to assign you to a pickup & delivery area at this time. We have, however, noted your request and will notify you if our service areas change. Thank you.", Nothing, False)
                    Me.RouteAddressValidMessageTitle = New StringProperty("Congratulations!", Nothing, False)
                    Me.RouteAddressValidMessageBody = New StringProperty("We pickup and deliver to your area!", Nothing, False)
                    ' Retail validation has its own success pair, separate from the route pair
                    ' above. This lets the two confirmations differ even though both titles
                    ' default to "Congratulations!".
                    Me.RetailAddressValidMessageTitle = New StringProperty("Congratulations!", Nothing, False)
                    Me.RetailAddressValidMessageBody = New StringProperty("We have successfully verified your address!", Nothing, False)
                    Me.SpecialInstructionsButtonCaption = New StringProperty("SPECIAL INSTRUCTIONS", Nothing, False)
                    Me.SpecialInstructionsCaption = New StringProperty("Special Instructions", Nothing, False)
                    Me.SpecialInstructionsInputFieldHint = New StringProperty("Notes/Gate code/Special instructions:", Nothing, False)
                    Me.SpecialInstructionsEmptyMessage = New StringProperty("No special instructions.", Nothing, False)

                    Me.RetailCustomerCaption = New StringProperty("Retail Customer", Nothing, False)
                    Me.DeliveryCustomerCaption = New StringProperty("Delivery Customer", Nothing, False)

                    ' The Boolean settings in this constructor use the three-argument
                    ' BooleanProperty form, with the same empty second argument and False third
                    ' argument each time. Only the first argument, the flag value itself, varies.
                    Me.HideRewardBalance = New BooleanProperty(False, "", False)
                    Me.RewardBalanceCaption = New StringProperty("Reward Balance", Nothing, False)
                    ' The {0} slot is a composite-format placeholder. The caption reads correctly
                    ' only where the points value is substituted, so with 150 points it becomes
                    ' "150 Points".
                    Me.RewardPointsCaption = New StringProperty("{0} Points", Nothing, False)

                    Me.StarchPreferenceCaption = New StringProperty("Starch", Nothing, False)
                    Me.FinishPreferenceCaption = New StringProperty("Finish", Nothing, False)

                    Me.PickupInstructionsCaption = New StringProperty("Pickup instructions:", Nothing, False)
                    Me.DeliveryInstructionsCaption = New StringProperty("Delivery instructions:", Nothing, False)
                    Me.CleaningInstructionsCaption = New StringProperty("Cleaning instructions:", Nothing, False)
                    Me.CleaningInstructionsHint = New StringProperty("Notes/Special instructions", Nothing, False)

                    ' The credit-card captions and prompts start here. ADD CARD, ADD / REMOVE and
                    ' ADD / UPDATE are three distinct button captions, not variants of one
                    ' setting.
                    Me.AddCreditCardButtonCaption = New StringProperty("ADD CARD", Nothing, False)
                    Me.AddOrRemoveCreditCardButtonCaption = New StringProperty("ADD / REMOVE CREDIT CARD", Nothing, False)
                    Me.AddOrUpdateCreditCardButtonCaption = New StringProperty("ADD / UPDATE CREDIT CARD", Nothing, False)
                    Me.AddRemoveCreditCardViewTitle = New StringProperty("Add/Remove Credit Card", Nothing, False)
                    ' The profile-modified title and message form a confirmation pair. The
                    ' notifications and credit-card removal prompts further down follow the same
                    ' title-and-message pattern.
                    Me.ProfileModifiedTitle = New StringProperty("Profile Modified", Nothing, False)
                    Me.ProfileModifiedMessage = New StringProperty("The profile was modified. Would you like to save changes?", Nothing, False)
                    Me.RemoveCreditCardTitle = New StringProperty("Remove Credit Card", Nothing, False)
                    Me.RemoveCreditCardMessage = New StringProperty("Are you sure you want to remove the credit card?", Nothing, False)

                    ' This pair holds the text shown when a delivery-address change is refused
                    ' while orders are in process or ready.
                    Me.DeliveryAddressModifiedTitle = New StringProperty("Delivery Address Modified", Nothing, False)
                    Me.DeliveryAddressModifiedMessage = New StringProperty("Sorry, the delivery address can not be changed as long as there are orders in process or ready. Please contact the Store for assistance.", Nothing, False)

                    Me.EnableDeliveryButtonCaption = New StringProperty("ENABLE DELIVERY", Nothing, False)
                    Me.EnableDeliveryConfirmTitle = New StringProperty("Enable Delivery Service", Nothing, False)
                    Me.EnableDeliveryConfirmMessage = New StringProperty("Are you sure you want to enable the delivery service?", Nothing, False)

                    Me.CreditCardsTitle = New StringProperty("Credit Cards", Nothing, False)
                    Me.CreditCardNumberCaption = New StringProperty("Card Number", Nothing, False)
                    Me.CreditCardExpiryMonthCaption = New StringProperty("Month", Nothing, False)
                    Me.CreditCardExpiryYearCaption = New StringProperty("Year", Nothing, False)
                    Me.DefaultCreditCardTitle = New StringProperty("Default Credit Card", Nothing, False)
                    Me.OtherCreditCardsTitle = New StringProperty("Others", Nothing, False)
                    Me.SelectDefaultCreditCardButtonCaption = New StringProperty("Select", Nothing, False)
                    Me.SelectDefaultCreditCardViewTitle = New StringProperty("Select the Default Credit Card", Nothing, False)

                    ' Each Hide flag in this constructor is followed by the caption of the element
                    ' it names, as with cash balance here and the A/R totals below.
                    Me.HideCashBalance = New BooleanProperty(False, "", False)
                    Me.CashBalanceCaption = New StringProperty("Cash Credit Balance", Nothing, False)

                    Me.HideARTotals = New BooleanProperty(False, "", False)
                    Me.ARTotalsCaption = New StringProperty("A/R Totals", Nothing, False)

                    ' The four overdue captions are ordered 0, 30, 60 and 90, and each is a
                    ' separate setting. Renaming one does not affect the others.
                    Me.AROverdueZeroCaption = New StringProperty("Overdue 0", Nothing, False)
                    Me.AROverdueThirtyCaption = New StringProperty("Overdue 30", Nothing, False)
                    Me.AROverdueSixtyCaption = New StringProperty("Overdue 60", Nothing, False)
                    Me.AROverdueNinetyCaption = New StringProperty("Overdue 90", Nothing, False)

                    Me.NotificationsButtonCaption = New StringProperty("NOTIFICATIONS", Nothing, False)
                    Me.NotificationsCaption = New StringProperty("Notifications", Nothing, False)
                    Me.NotificationsModifiedTitle = New StringProperty("Notifications Modified", Nothing, False)
                    Me.NotificationsModifiedMessage = New StringProperty("The notifications were modified. Would you like to save changes?", Nothing, False)
                    Me.NotificationMethodEmail1Hint = New StringProperty("", Nothing, False)
                    Me.NotificationMethodEmail2Hint = New StringProperty("", Nothing, False)
                    Me.NotificationMethodEmail3Hint = New StringProperty("", Nothing, False)
                    Me.NotificationMethodEmail4Hint = New StringProperty("", Nothing, False)
                    ' The phone hints cover six labelled channels: cell, home, work, primary,
                    ' other and SMS. Each has its own trailing-colon caption.
                    Me.NotificationMethodPhoneCellHint = New StringProperty("Cell:", Nothing, False)
                    Me.NotificationMethodPhoneHomeHint = New StringProperty("Home:", Nothing, False)
                    Me.NotificationMethodPhoneWorkHint = New StringProperty("Work:", Nothing, False)
                    Me.NotificationMethodPhonePrimaryHint = New StringProperty("Primary:", Nothing, False)
                    Me.NotificationMethodPhoneOtherHint = New StringProperty("Other:", Nothing, False)
                    Me.NotificationMethodPhoneSMSHint = New StringProperty("SMS:", Nothing, False)
                    Me.DisableAllNotificationsTitle = New StringProperty("Disable All Notifications", Nothing, False)

                    ' HideBirthdayField is the only Hide flag in this constructor that defaults to
                    ' True; every other Hide flag here defaults to False. AllowChangingHomeStore
                    ' also defaults to True.
                    Me.HideBirthdayField = New BooleanProperty(True, "", False)
                    Me.HideLockerPinField = New BooleanProperty(False, "", False)
                    Me.HideDeliveryAddressButton = New BooleanProperty(False, "", False)
                    Me.HideBillingAddressButton = New BooleanProperty(False, "", False)
                    Me.AllowChangingHomeStore = New BooleanProperty(True, "", False)

                End Sub


                ''' <summary>
                ''' This property has no initializer, so its value comes solely from the constructor
                ''' assignment of "Profile". The ordinals in this class run 1, 2 and 3 in
                ''' declaration order.
                ''' </summary>
                <OrdinalAttribute(1), ID("{6A7CADB6-CB0F-478D-A54B-28D895FFBB6E}"), Caption("View Title"), Access(AccessLevel.Configuration)>
                Public Property ViewTitle As StringProperty

                ''' <summary>
                ''' This property defaults to "Edit" through the constructor and carries ordinal 2.
                ''' </summary>
                <OrdinalAttribute(2), ID("{16D3D072-81D1-45E8-80F9-714E246BE096}"), Caption("Profile Edit Caption"), Access(AccessLevel.Configuration)>
                Public Property ProfileEditCaption As StringProperty

                ''' <summary>
                ''' This property defaults to "Save" through the constructor and carries ordinal 3,
                ''' the last of the three declared here.
                ''' </summary>
                <OrdinalAttribute(3), ID("{70C6E658-7AC7-4436-8A47-AE1E843F5098}"), Caption("Profile Save Caption"), Access(AccessLevel.Configuration)>
                Public Property ProfileSaveCaption As StringProperty

            End Class

#End Region

        End Class

#End Region

    End Class

End Namespace
