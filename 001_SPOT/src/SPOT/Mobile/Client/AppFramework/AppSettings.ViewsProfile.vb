' Declares nested settings containers, and the innermost one holds the texts and two on/off
' switches for a profile view, each as a typed property object. Each of the 43 public properties
' wraps one private field with the same name plus a leading underscore. Its getter and setter only
' read or replace that field. Every property carries four attributes: an ordinal, a distinct
' GUID-format identifier, a readable caption and an access attribute given Nothing. The ordinals
' run without gaps from 48 to 90 in declaration order. The accessors hold no logic, so the
' attribute constants and the declaration order are what a change must keep intact.
Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits SYTANOR.AppFramework.MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits SYTANOR.AppFramework.MetaStoreContainer

        Partial Public Class ViewSettingsProfileNode
            Inherits SYTANOR.AppFramework.MetaStoreContainer

            ''' <summary>
            ''' None of the fields has an initializer. Each one therefore holds its type's default
            ''' value until a setter assigns it, and every getter hands back that default when
            ''' nothing has been assigned.
            ''' </summary>
            Private _AddOrRemoveCreditCardButtonCaption As SYTANOR.AppFramework.StringProperty
            Private _AddOrUpdateCreditCardButtonCaption As SYTANOR.AppFramework.StringProperty
            Private _AddRemoveCreditCardViewTitle As SYTANOR.AppFramework.StringProperty
            ''' <summary>
            ''' These two fields, and the pairs that follow (remove card, delivery address, enable
            ''' delivery, notifications modified), come as a title and a message. Both halves of a
            ''' pair keep adjacent ordinals, for example 51 and 52 here.
            ''' </summary>
            Private _ProfileModifiedTitle As SYTANOR.AppFramework.StringProperty
            Private _ProfileModifiedMessage As SYTANOR.AppFramework.StringProperty
            Private _RemoveCreditCardTitle As SYTANOR.AppFramework.StringProperty
            Private _RemoveCreditCardMessage As SYTANOR.AppFramework.StringProperty
            Private _DeliveryAddressModifiedTitle As SYTANOR.AppFramework.StringProperty
            Private _DeliveryAddressModifiedMessage As SYTANOR.AppFramework.StringProperty
            Private _EnableDeliveryButtonCaption As SYTANOR.AppFramework.StringProperty
            Private _EnableDeliveryConfirmTitle As SYTANOR.AppFramework.StringProperty
            Private _EnableDeliveryConfirmMessage As SYTANOR.AppFramework.StringProperty
            ''' <summary>
            ''' The four credit card fields starting here map to ordinals 60 through 63, in the same
            ''' order as the declarations.
            ''' </summary>
            Private _CreditCardsTitle As SYTANOR.AppFramework.StringProperty
            Private _CreditCardNumberCaption As SYTANOR.AppFramework.StringProperty
            Private _CreditCardExpiryMonthCaption As SYTANOR.AppFramework.StringProperty
            Private _CreditCardExpiryYearCaption As SYTANOR.AppFramework.StringProperty
            Private _DefaultCreditCardTitle As SYTANOR.AppFramework.StringProperty
            Private _OtherCreditCardsTitle As SYTANOR.AppFramework.StringProperty
            Private _SelectDefaultCreditCardButtonCaption As SYTANOR.AppFramework.StringProperty
            Private _SelectDefaultCreditCardViewTitle As SYTANOR.AppFramework.StringProperty
            ''' <summary>
            ''' This is the first of only two BooleanProperty fields; the other 41 are
            ''' StringProperty. Each of the two boolean switches is declared directly before a
            ''' related caption field.
            ''' </summary>
            Private _HideCashBalance As SYTANOR.AppFramework.BooleanProperty
            Private _CashBalanceCaption As SYTANOR.AppFramework.StringProperty
            Private _HideARTotals As SYTANOR.AppFramework.BooleanProperty
            Private _ARTotalsCaption As SYTANOR.AppFramework.StringProperty
            ''' <summary>
            ''' The four overdue caption fields form a block that maps to ordinals 72 through 75.
            ''' The block sits just after the totals caption at 71.
            ''' </summary>
            Private _AROverdueZeroCaption As SYTANOR.AppFramework.StringProperty
            Private _AROverdueThirtyCaption As SYTANOR.AppFramework.StringProperty
            Private _AROverdueSixtyCaption As SYTANOR.AppFramework.StringProperty
            Private _AROverdueNinetyCaption As SYTANOR.AppFramework.StringProperty
            Private _NotificationsButtonCaption As SYTANOR.AppFramework.StringProperty
            Private _NotificationsCaption As SYTANOR.AppFramework.StringProperty
            Private _NotificationsModifiedTitle As SYTANOR.AppFramework.StringProperty
            Private _NotificationsModifiedMessage As SYTANOR.AppFramework.StringProperty
            ''' <summary>
            ''' The ten notification-method hint fields, four email and six phone, take ordinals 80
            ''' through 89. They are declared in the same order as their properties.
            ''' </summary>
            Private _NotificationMethodEmail1Hint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodEmail2Hint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodEmail3Hint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodEmail4Hint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodPhoneCellHint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodPhoneHomeHint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodPhoneWorkHint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodPhonePrimaryHint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodPhoneOtherHint As SYTANOR.AppFramework.StringProperty
            Private _NotificationMethodPhoneSMSHint As SYTANOR.AppFramework.StringProperty
            ''' <summary>
            ''' This last field maps to ordinal 90, the highest value in the class.
            ''' </summary>
            Private _DisableAllNotificationsTitle As SYTANOR.AppFramework.StringProperty

            ''' <summary>
            ''' Ordinal 48 is the lowest in this class. The n-th property counted from zero gets
            ''' ordinal 48 + n; for example, the 43rd property, DisableAllNotificationsTitle, gets
            ''' 48 + 42 = 90. A new property kept in this pattern would take 91 and a fresh
            ''' identifier.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(48), SYTANOR.AppFramework.IDAttribute("{0C3B1BEC-44AF-49B2-AFB3-EA233C766EBD}"), SYTANOR.AppFramework.CaptionAttribute("Add/Remove Credit Card Button Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property AddOrRemoveCreditCardButtonCaption As SYTANOR.AppFramework.StringProperty
                Get
                    ' The getter returns the field exactly as stored. It creates no instance and
                    ' supplies no fallback, so a caller sees the default value when no setter has
                    ' run.
                    Return _AddOrRemoveCreditCardButtonCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    ' The setter stores its argument without a check or notification. An
                    ' assignment of Nothing is accepted, and the getter later returns it.
                    _AddOrRemoveCreditCardButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 49 directly follows the button caption above. Its caption text differs from
            ''' the one above only in "Update" versus "Remove", so the two are told apart by their
            ''' identifiers and ordinals, not by a shared prefix.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(49), SYTANOR.AppFramework.IDAttribute("{426600D9-816F-4115-A869-1FD5D7499D7D}"), SYTANOR.AppFramework.CaptionAttribute("Add/Update Credit Card Button Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property AddOrUpdateCreditCardButtonCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _AddOrUpdateCreditCardButtonCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    ' A new assignment replaces the earlier reference in the field. Any other
                    ' holder of the earlier object keeps it unchanged, because this accessor only
                    ' swaps what the field points to.
                    _AddOrUpdateCreditCardButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 50. The caption here reads "Add/Remove Credit Card View Title", while the
            ''' property name drops the "Or" used by the two properties above. The caption string
            ''' and the member name are separate constants and do not have to match.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(50), SYTANOR.AppFramework.IDAttribute("{A4344E54-9EDA-4E73-8224-E26E251DA827}"), SYTANOR.AppFramework.CaptionAttribute("Add/Remove Credit Card View Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property AddRemoveCreditCardViewTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _AddRemoveCreditCardViewTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _AddRemoveCreditCardViewTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 51 opens the first title-and-message pair. Its partner,
            ''' ProfileModifiedMessage, takes 52.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(51), SYTANOR.AppFramework.IDAttribute("{736DA800-318F-453D-A49D-3F4F34FBCFBD}"), SYTANOR.AppFramework.CaptionAttribute("Profile Modified Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property ProfileModifiedTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _ProfileModifiedTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    ' The setter raises no event in this file, so code that shows the title must
                    ' read the property again after it changes.
                    _ProfileModifiedTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 52, paired with the title at 51. Like every string member here, it is typed
            ''' as StringProperty, not as a plain String.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(52), SYTANOR.AppFramework.IDAttribute("{8FEB4221-3587-445C-819D-E3F59D13D77D}"), SYTANOR.AppFramework.CaptionAttribute("Profile Modified Message"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property ProfileModifiedMessage As SYTANOR.AppFramework.StringProperty
                Get
                    Return _ProfileModifiedMessage
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _ProfileModifiedMessage = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 53. RemoveCreditCardTitle and RemoveCreditCardMessage at 54 form the second
            ''' title-and-message pair.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(53), SYTANOR.AppFramework.IDAttribute("{6231F24B-F316-4054-8E55-4BED8A247923}"), SYTANOR.AppFramework.CaptionAttribute("Remove Credit Card Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property RemoveCreditCardTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _RemoveCreditCardTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _RemoveCreditCardTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 54 closes the remove-card pair. The identifier string here is a literal
            ''' constant fixed at compile time, like every other attribute argument in the class.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(54), SYTANOR.AppFramework.IDAttribute("{3BD2708B-D171-4713-935F-753F0B607F7C}"), SYTANOR.AppFramework.CaptionAttribute("Remove Credit Card Message"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property RemoveCreditCardMessage As SYTANOR.AppFramework.StringProperty
                Get
                    Return _RemoveCreditCardMessage
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _RemoveCreditCardMessage = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinals 55 and 56 hold the delivery address title and message, in the same
            ''' title-then-message order used by the other pairs.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(55), SYTANOR.AppFramework.IDAttribute("{7E1834E3-21BA-4211-B8DF-A85EA74E61FA}"), SYTANOR.AppFramework.CaptionAttribute("Delivery Address Modified Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property DeliveryAddressModifiedTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _DeliveryAddressModifiedTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _DeliveryAddressModifiedTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 56. Reordering this declaration would not change its ordinal, because the
            ''' number is written in the attribute, not derived from position. Only the observed
            ''' numbering pattern would be broken.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(56), SYTANOR.AppFramework.IDAttribute("{543D3AC4-86AB-48E7-9D32-1E7777BFF99B}"), SYTANOR.AppFramework.CaptionAttribute("Delivery Address Modified Message"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property DeliveryAddressModifiedMessage As SYTANOR.AppFramework.StringProperty
                Get
                    Return _DeliveryAddressModifiedMessage
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _DeliveryAddressModifiedMessage = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 57 is a single button caption. It is followed by the confirm title and
            ''' message at 58 and 59.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(57), SYTANOR.AppFramework.IDAttribute("{987B8A4A-4942-4DC0-8F41-CBA7BBA51385}"), SYTANOR.AppFramework.CaptionAttribute("Enable Delivery Button Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property EnableDeliveryButtonCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _EnableDeliveryButtonCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _EnableDeliveryButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 58 starts the enable-delivery confirm pair. Each caption attribute restates
            ''' the member name with spaces, for example "Enable Delivery Confirm Title".
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(58), SYTANOR.AppFramework.IDAttribute("{B4AB90AC-D302-48EB-8ADC-28C62C9C6AB6}"), SYTANOR.AppFramework.CaptionAttribute("Enable Delivery Confirm Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property EnableDeliveryConfirmTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _EnableDeliveryConfirmTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _EnableDeliveryConfirmTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 59 completes the confirm pair that began at 58.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(59), SYTANOR.AppFramework.IDAttribute("{1B7B363B-A4FE-4203-8901-C119C916F96B}"), SYTANOR.AppFramework.CaptionAttribute("Enable Delivery Confirm Message"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property EnableDeliveryConfirmMessage As SYTANOR.AppFramework.StringProperty
                Get
                    Return _EnableDeliveryConfirmMessage
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _EnableDeliveryConfirmMessage = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 60 heads the credit card group, which runs through ordinal 67 and ends with
            ''' the select-default view title.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(60), SYTANOR.AppFramework.IDAttribute("{7E2CC5EB-E573-48D5-8A9C-1D96CF9C233F}"), SYTANOR.AppFramework.CaptionAttribute("Credit Cards Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property CreditCardsTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _CreditCardsTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _CreditCardsTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 61. The accessor stores the property object only; it holds no card number
            ''' value of its own in this class.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(61), SYTANOR.AppFramework.IDAttribute("{78ECA691-1627-423E-AE7C-C87680AB524A}"), SYTANOR.AppFramework.CaptionAttribute("Credit Card Number Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property CreditCardNumberCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _CreditCardNumberCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _CreditCardNumberCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinals 62 and 63 hold the month and year captions as two separate properties, not
            ''' one combined value.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(62), SYTANOR.AppFramework.IDAttribute("{1C9B5D9B-61DA-4595-A3E7-F2F41944BC9E}"), SYTANOR.AppFramework.CaptionAttribute("Credit Card Expiry Month Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property CreditCardExpiryMonthCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _CreditCardExpiryMonthCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _CreditCardExpiryMonthCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 63. Its access attribute receives Nothing, as every other property's does,
            ''' so no property in this class passes a different access argument.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(63), SYTANOR.AppFramework.IDAttribute("{BDB45887-83C3-4A09-95DA-E5654B7E39A1}"), SYTANOR.AppFramework.CaptionAttribute("Credit Card Expiry Year Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property CreditCardExpiryYearCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _CreditCardExpiryYearCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _CreditCardExpiryYearCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 64. DefaultCreditCardTitle and OtherCreditCardsTitle at 65 are declared one
            ''' after the other, with no gap in ordinals.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(64), SYTANOR.AppFramework.IDAttribute("{57879ECE-79A7-4FAA-AB83-4D464E4E7104}"), SYTANOR.AppFramework.CaptionAttribute("Default Credit Card Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property DefaultCreditCardTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _DefaultCreditCardTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _DefaultCreditCardTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 65. This member is plural, while DefaultCreditCardTitle above is singular,
            ''' and the captions follow the same wording.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(65), SYTANOR.AppFramework.IDAttribute("{7F0703EB-F473-4528-92AB-B10C5CD7125B}"), SYTANOR.AppFramework.CaptionAttribute("Other Credit Cards Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property OtherCreditCardsTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _OtherCreditCardsTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _OtherCreditCardsTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinals 66 and 67 pair a button caption with a view title for selecting the default
            ''' card, matching the pattern used at 48 and 50.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(66), SYTANOR.AppFramework.IDAttribute("{FC4FC439-8F3B-4496-8CA7-D23E32078686}"), SYTANOR.AppFramework.CaptionAttribute("Select Default Credit Card Button Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property SelectDefaultCreditCardButtonCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _SelectDefaultCreditCardButtonCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _SelectDefaultCreditCardButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 67 is the last credit card member; the next ordinal switches to a
            ''' BooleanProperty.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(67), SYTANOR.AppFramework.IDAttribute("{6557A0D5-6091-487B-94E8-E45C3D46F54E}"), SYTANOR.AppFramework.CaptionAttribute("Select Default Credit Card View Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property SelectDefaultCreditCardViewTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _SelectDefaultCreditCardViewTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _SelectDefaultCreditCardViewTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 68 is the first non-string property. Its getter and setter are typed as
            ''' BooleanProperty and so accept only that type, not a StringProperty.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(68), SYTANOR.AppFramework.IDAttribute("{E2ADF6C2-4105-4A52-AAEA-F70FFAC32918}"), SYTANOR.AppFramework.CaptionAttribute("Hide Cash Balance"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property HideCashBalance As SYTANOR.AppFramework.BooleanProperty
                Get
                    Return _HideCashBalance
                End Get
                Set(value As SYTANOR.AppFramework.BooleanProperty)
                    ' The same store-only rule applies as for the string members. The boolean
                    ' container object is replaced as a whole, and no flag value is read or
                    ' changed here.
                    _HideCashBalance = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 69 is the caption declared right after the switch at 68. The pattern repeats
            ''' once more at 70 and 71.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(69), SYTANOR.AppFramework.IDAttribute("{652386CC-28F6-4918-B4C1-4DA98D676BAA}"), SYTANOR.AppFramework.CaptionAttribute("Cash Balance Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property CashBalanceCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _CashBalanceCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _CashBalanceCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 70, the second and last BooleanProperty in the class. Its caption text uses
            ''' "A/R" while the member name uses "AR".
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(70), SYTANOR.AppFramework.IDAttribute("{0F60104D-8972-47E4-B07F-EF21347D6F04}"), SYTANOR.AppFramework.CaptionAttribute("Hide A/R Totals"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property HideARTotals As SYTANOR.AppFramework.BooleanProperty
                Get
                    Return _HideARTotals
                End Get
                Set(value As SYTANOR.AppFramework.BooleanProperty)
                    _HideARTotals = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 71 introduces the A/R caption block. The four overdue captions at 72 through
            ''' 75 follow it directly.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(71), SYTANOR.AppFramework.IDAttribute("{3AFBD9C4-B650-4690-9249-B90B338254B2}"), SYTANOR.AppFramework.CaptionAttribute("A/R Totals Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property ARTotalsCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _ARTotalsCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _ARTotalsCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 72. The overdue members are named Zero, Thirty, Sixty and Ninety, and take
            ''' ordinals 72, 73, 74 and 75 in that order.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(72), SYTANOR.AppFramework.IDAttribute("{98660F9A-6DC3-4439-B854-573EAD71E527}"), SYTANOR.AppFramework.CaptionAttribute("A/R Overdue Zero Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property AROverdueZeroCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _AROverdueZeroCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _AROverdueZeroCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 73. Each overdue caption is a separate property with its own identifier, so
            ''' changing one leaves the others untouched.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(73), SYTANOR.AppFramework.IDAttribute("{343986E6-3928-476B-84F0-DC1CE1D67536}"), SYTANOR.AppFramework.CaptionAttribute("A/R Overdue Thirty Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property AROverdueThirtyCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _AROverdueThirtyCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _AROverdueThirtyCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 74, the third of the four overdue captions.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(74), SYTANOR.AppFramework.IDAttribute("{9084879B-99BF-4649-B8D2-5C4E24699070}"), SYTANOR.AppFramework.CaptionAttribute("A/R Overdue Sixty Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property AROverdueSixtyCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _AROverdueSixtyCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _AROverdueSixtyCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 75 closes the overdue block; the notification members begin at 76.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(75), SYTANOR.AppFramework.IDAttribute("{9CF550F6-4A5D-4A1A-BE2F-452B86625F02}"), SYTANOR.AppFramework.CaptionAttribute("A/R Overdue Ninety Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property AROverdueNinetyCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _AROverdueNinetyCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _AROverdueNinetyCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 76. This button caption and NotificationsCaption at 77 precede the
            ''' notifications title-and-message pair at 78 and 79.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(76), SYTANOR.AppFramework.IDAttribute("{4946A746-8B77-488B-B8AA-734972838A36}"), SYTANOR.AppFramework.CaptionAttribute("Notifications Button Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationsButtonCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationsButtonCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationsButtonCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 77. This is a single caption, not part of a title-and-message pair.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(77), SYTANOR.AppFramework.IDAttribute("{4DDB2466-EF6A-416B-A487-ADE35D689EBC}"), SYTANOR.AppFramework.CaptionAttribute("Notifications Caption"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationsCaption As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationsCaption
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationsCaption = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 78 starts the last title-and-message pair in the class. The message follows
            ''' at 79.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(78), SYTANOR.AppFramework.IDAttribute("{FF0D1BBD-7915-4DD8-8BE2-E190B5BDCD44}"), SYTANOR.AppFramework.CaptionAttribute("Notifications Modified Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationsModifiedTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationsModifiedTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationsModifiedTitle = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 79 completes that pair. After it come only hint properties and one closing
            ''' title.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(79), SYTANOR.AppFramework.IDAttribute("{E5AD0EE7-41E8-4971-A712-C9556BAE923C}"), SYTANOR.AppFramework.CaptionAttribute("Notifications Modified Message"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationsModifiedMessage As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationsModifiedMessage
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationsModifiedMessage = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 80 begins ten hint properties. The email hints are numbered 1 to 4 in their
            ''' names and map to ordinals 80 to 83, so EmailN sits at ordinal 79 + N.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(80), SYTANOR.AppFramework.IDAttribute("{EF373A72-0913-4403-8A9D-F7B00ABD5603}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Email1 Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodEmail1Hint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodEmail1Hint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodEmail1Hint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 81, which is 79 + 2, matches the Email2 in the name.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(81), SYTANOR.AppFramework.IDAttribute("{CC829440-3A20-422A-A93D-7C790C497C97}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Email2 Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodEmail2Hint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodEmail2Hint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodEmail2Hint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 82 for Email3. The caption writes the digit directly after "Email", with no
            ''' space, just as the member name does.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(82), SYTANOR.AppFramework.IDAttribute("{4BB33146-084A-4385-9B36-3103BCA3C741}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Email3 Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodEmail3Hint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodEmail3Hint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodEmail3Hint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 83 for Email4 is the last email hint. The phone hints start at 84.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(83), SYTANOR.AppFramework.IDAttribute("{54EA8924-B762-4FE8-984A-2FE776FB5BD3}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Email4 Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodEmail4Hint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodEmail4Hint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodEmail4Hint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 84 begins six phone hints: Cell, Home, Work, Primary, Other and SMS, at
            ''' ordinals 84 through 89.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(84), SYTANOR.AppFramework.IDAttribute("{2C76B2E4-B323-487F-B25A-48A107849A0A}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Phone Cell Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodPhoneCellHint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodPhoneCellHint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodPhoneCellHint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 85 for the home phone hint, declared right after the cell hint.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(85), SYTANOR.AppFramework.IDAttribute("{06C52979-79E3-4E03-9FD5-226B11684246}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Phone Home Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodPhoneHomeHint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodPhoneHomeHint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodPhoneHomeHint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 86. Like every hint member, its getter returns the stored field without
            ''' formatting or lookup.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(86), SYTANOR.AppFramework.IDAttribute("{6D3DE433-BFB5-4573-92FE-7EA101A0877A}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Phone Work Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodPhoneWorkHint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodPhoneWorkHint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodPhoneWorkHint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 87 for the primary phone hint.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(87), SYTANOR.AppFramework.IDAttribute("{AFDF22EF-E397-4CBF-9346-14EF11831872}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Phone Primary Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodPhonePrimaryHint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodPhonePrimaryHint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodPhonePrimaryHint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 88 for the other phone hint, the second-to-last phone member.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(88), SYTANOR.AppFramework.IDAttribute("{704D807B-3AD8-47FC-9378-DB19C5B07393}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Phone Other Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodPhoneOtherHint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodPhoneOtherHint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodPhoneOtherHint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 89 closes the phone hints. "SMS" stays uppercase in both the member name and
            ''' the caption.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(89), SYTANOR.AppFramework.IDAttribute("{23536344-076B-49C4-BE20-4AA966D6BFCB}"), SYTANOR.AppFramework.CaptionAttribute("Notification Method Phone SMS Hint"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property NotificationMethodPhoneSMSHint As SYTANOR.AppFramework.StringProperty
                Get
                    Return _NotificationMethodPhoneSMSHint
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    _NotificationMethodPhoneSMSHint = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 90 is the final and highest ordinal. With 48 as the lowest, the class uses
            ''' 43 consecutive values, one per property.
            ''' </summary>
            <SYTANOR.AppFramework.OrdinalAttribute(90), SYTANOR.AppFramework.IDAttribute("{B38C82A9-29B5-4950-9082-FF45AA107F42}"), SYTANOR.AppFramework.CaptionAttribute("Disable All Notifications Title"), SYTANOR.AppFramework.AccessAttribute(Nothing)>
            Public Property DisableAllNotificationsTitle As SYTANOR.AppFramework.StringProperty
                Get
                    Return _DisableAllNotificationsTitle
                End Get
                Set(value As SYTANOR.AppFramework.StringProperty)
                    ' This last setter follows the same rule as the others and only replaces the
                    ' stored field.
                    _DisableAllNotificationsTitle = value
                End Set
            End Property

        End Class

    End Class

End Class
End Namespace
