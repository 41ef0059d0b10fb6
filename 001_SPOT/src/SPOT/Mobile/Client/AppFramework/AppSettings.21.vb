' Declares the customer-editable settings for an orders view as forty typed setting properties on
' a node nested two levels inside AppSettings, and each enclosing node derives from
' MetaStoreContainer. Every property is a plain get/set pair over its own private backing field,
' so values pass in and out unchanged, with no validation, defaulting, cross-field logic or change
' notification anywhere in this code. Each property carries five attributes: an Ordinal, a GUID in
' ID, a display Caption, Access(AccessLevel.Customer), and, on the two returned-state icons only,
' a DPI Tag. Ordinals run from 18 to 57 in declaration order with no gaps or repeats, and the
' backing fields are declared in that same order.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsOrdersNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Backing fields for ordinals 18 to 29: the returned-state icons and visibility flag,
            ''' then table header and row styling. No field here has an initializer, so each holds
            ''' its type's default value until its setter is first called.
            ''' </summary>
            Private _ReturnedUnselectedIcon As ImageProperty
            Private _ReturnedSelectedIcon As ImageProperty
            Private _ReturnedHidden As BooleanProperty
            ''' <summary>
            ''' The header has two colours, foreground and background. Rows also use two separator
            ''' colours, so table styling is spread across six colour fields in all.
            ''' </summary>
            Private _TableHeaderForegroundColor As ColorProperty
            Private _TableHeaderBackgroundColor As ColorProperty
            Private _TableHeaderFont As FontProperty
            Private _TableEntryStandardFont As FontProperty
            Private _TableEntryStandardColor As ColorProperty
            Private _TableEntryHighlightedFont As FontProperty
            Private _TableEntryHighlightedColor As ColorProperty
            Private _TableEntrySeparatorColor1 As ColorProperty
            Private _TableEntrySeparatorColor2 As ColorProperty

            ''' <summary>
            ''' Backing fields for ordinals 30 to 37, the column header texts plus one flag for the
            ''' price column.
            ''' </summary>
            Private _InvoiceNumberHeader As StringProperty
            Private _PromisedDateHeader As StringProperty
            Private _ReadyDateHeader As StringProperty
            Private _SoldDateHeader As StringProperty
            Private _PriceHeader As StringProperty
            ''' <summary>
            ''' PriceHidden and HideItemPrices (declared below) are independent fields with
            ''' different IDs, so assigning either one leaves the other unchanged.
            ''' </summary>
            Private _PriceHidden As BooleanProperty
            Private _ItemHeader As StringProperty
            Private _ProductDetailsHeader As StringProperty

            ''' <summary>
            ''' Backing fields for ordinals 38 to 46: the order label, the counter, delivery and
            ''' locker labels, the section headers, the credit-card payment text and the order total
            ''' label.
            ''' </summary>
            Private _OrderLabel As StringProperty
            Private _OrderCounterLabel As StringProperty
            Private _OrderDeliveryLabel As StringProperty
            Private _OrderLockerLabel As StringProperty
            Private _CouponSectionHeader As StringProperty
            Private _DiscountSectionHeader As StringProperty
            Private _OrderPaymentSectionHeader As StringProperty
            Private _PaymentTypeCreditCard As StringProperty
            Private _OrderTotalLabel As StringProperty

            ''' <summary>
            ''' Backing fields for the four labels of the totals block, ordinals 47 to 50, kept in
            ''' subtotal, enviro, tax, total order.
            ''' </summary>
            Private _OrderDetailsSubtotalLabel As StringProperty
            Private _OrderDetailsEnviroLabel As StringProperty
            Private _OrderDetailsTaxLabel As StringProperty
            Private _OrderDetailsTotalLabel As StringProperty

            ''' <summary>
            ''' Backing fields for ordinals 51 to 57: the pieces label, the price-pending label, the
            ''' promised-date format text, the three locker labels and a second price-hiding flag.
            ''' </summary>
            Private _OrderDetailsPiecesLabel As StringProperty
            Private _OrderDetailsPriceTBDLabel As StringProperty
            Private _OrderPromisedDateFormat As StringProperty
            Private _LockerSectionHeader As StringProperty
            Private _LockerNumberLabel As StringProperty
            Private _LockerPINLabel As StringProperty
            Private _HideItemPrices As BooleanProperty

            ''' <summary>
            ''' Ordinal 18 is the lowest in this file. Only this property and ReturnedSelectedIcon
            ''' carry Tag("DPI"); every other property here has just the four remaining attributes.
            ''' </summary>
            <Ordinal(18)> <ID("{C8AA2D30-E0CD-4B27-B816-9EE33D7AED4C}")> <Caption("Returned Unselected Icon")> <Tag("DPI")> <Access(AccessLevel.Customer)>
            Public Property ReturnedUnselectedIcon() As ImageProperty
                Get
                    Return _ReturnedUnselectedIcon
                End Get
                Set(ByVal value As ImageProperty)
                    ' The value is stored as given, Nothing included, with no image or size checks
                    ' and no notification.
                    _ReturnedUnselectedIcon = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 19 pairs with the unselected icon above; the two differ only in name, ID,
            ''' caption and ordinal.
            ''' </summary>
            <Ordinal(19)> <ID("{F810B6A5-B4A7-4588-BB24-A7F9F5876F64}")> <Caption("Returned Selected Icon")> <Tag("DPI")> <Access(AccessLevel.Customer)>
            Public Property ReturnedSelectedIcon() As ImageProperty
                Get
                    Return _ReturnedSelectedIcon
                End Get
                Set(ByVal value As ImageProperty)
                    ' Replacing one icon does not touch the other, so an unselected/selected pair
                    ' can end up mismatched if only one is set.
                    _ReturnedSelectedIcon = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 20, a BooleanProperty without the DPI tag. Nothing in this class reads it to
            ''' hide or show the two icons above.
            ''' </summary>
            <Ordinal(20)> <ID("{C7192457-8D6A-41A4-8D2B-F1823A69DC65}")> <Caption("Returned Hidden")> <Access(AccessLevel.Customer)>
            Public Property ReturnedHidden() As BooleanProperty
                Get
                    Return _ReturnedHidden
                End Get
                Set(ByVal value As BooleanProperty)
                    _ReturnedHidden = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 21 is the first of the six table styling entries (21 to 26), mixing
            ''' ColorProperty and FontProperty types.
            ''' </summary>
            <Ordinal(21)> <ID("{8AB8AE70-2438-4F20-BB25-A483AF00DBAC}")> <Caption("Table Header Foreground Color")> <Access(AccessLevel.Customer)>
            Public Property TableHeaderForegroundColor() As ColorProperty
                Get
                    Return _TableHeaderForegroundColor
                End Get
                Set(ByVal value As ColorProperty)
                    ' A plain assignment, so reading the property straight after setting it
                    ' returns the same value.
                    _TableHeaderForegroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 22 is the background partner of the foreground colour at ordinal 21.
            ''' </summary>
            <Ordinal(22)> <ID("{15134452-01DA-4F49-93C6-07EDB026E77C}")> <Caption("Table Header Background Color")> <Access(AccessLevel.Customer)>
            Public Property TableHeaderBackgroundColor() As ColorProperty
                Get
                    Return _TableHeaderBackgroundColor
                End Get
                Set(ByVal value As ColorProperty)
                    _TableHeaderBackgroundColor = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 23; the header font is stored apart from both entry fonts, so changing it
            ''' leaves row text unchanged.
            ''' </summary>
            <Ordinal(23)> <ID("{DBFAEF20-6920-4BCF-8DB1-4B56846805FF}")> <Caption("Table Header Font")> <Access(AccessLevel.Customer)>
            Public Property TableHeaderFont() As FontProperty
                Get
                    Return _TableHeaderFont
                End Get
                Set(ByVal value As FontProperty)
                    _TableHeaderFont = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 24 begins a standard font/colour pair (24 and 25) for ordinary table rows.
            ''' </summary>
            <Ordinal(24)> <ID("{AE638B4E-BFA9-4DFE-BB28-1625960AEC4E}")> <Caption("Table Entry Standard Font")> <Access(AccessLevel.Customer)>
            Public Property TableEntryStandardFont() As FontProperty
                Get
                    Return _TableEntryStandardFont
                End Get
                Set(ByVal value As FontProperty)
                    _TableEntryStandardFont = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 25 is the colour paired with the standard entry font above.
            ''' </summary>
            <Ordinal(25)> <ID("{2D244207-ECC1-4B53-8F3D-8407E4C2E5B3}")> <Caption("Table Entry Standard Color")> <Access(AccessLevel.Customer)>
            Public Property TableEntryStandardColor() As ColorProperty
                Get
                    Return _TableEntryStandardColor
                End Get
                Set(ByVal value As ColorProperty)
                    _TableEntryStandardColor = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 26 begins the highlighted font/colour pair (26 and 27), which mirrors the
            ''' standard pair.
            ''' </summary>
            <Ordinal(26)> <ID("{AD75AE14-AC40-4F66-8AFA-EF488F0CDFC4}")> <Caption("Table Entry Highlighted Font")> <Access(AccessLevel.Customer)>
            Public Property TableEntryHighlightedFont() As FontProperty
                Get
                    Return _TableEntryHighlightedFont
                End Get
                Set(ByVal value As FontProperty)
                    _TableEntryHighlightedFont = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 27 is the colour that goes with the highlighted font.
            ''' </summary>
            <Ordinal(27)> <ID("{5546FA5D-D571-45D0-AD6D-366489DE2667}")> <Caption("Table Entry Highlighted Color")> <Access(AccessLevel.Customer)>
            Public Property TableEntryHighlightedColor() As ColorProperty
                Get
                    Return _TableEntryHighlightedColor
                End Get
                Set(ByVal value As ColorProperty)
                    _TableEntryHighlightedColor = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 28 is the first of two separator colours. The numeric suffix is the only
            ''' thing in the name that tells it apart from ordinal 29.
            ''' </summary>
            <Ordinal(28)> <ID("{A2F9B6DB-698E-4ED5-9659-C5CA33CC7E9E}")> <Caption("Table Entry Separator Color 1")> <Access(AccessLevel.Customer)>
            Public Property TableEntrySeparatorColor1() As ColorProperty
                Get
                    Return _TableEntrySeparatorColor1
                End Get
                Set(ByVal value As ColorProperty)
                    _TableEntrySeparatorColor1 = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 29 is the last styling entry; the header texts start at 30.
            ''' </summary>
            <Ordinal(29)> <ID("{5EB2A47B-484E-48DD-A532-401128F9619F}")> <Caption("Table Entry Separator Color 2")> <Access(AccessLevel.Customer)>
            Public Property TableEntrySeparatorColor2() As ColorProperty
                Get
                    Return _TableEntrySeparatorColor2
                End Get
                Set(ByVal value As ColorProperty)
                    _TableEntrySeparatorColor2 = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 30. The caption reads "Invoice# Header" while the property is
            ''' InvoiceNumberHeader, so a search by caption text will not find the property name.
            ''' </summary>
            <Ordinal(30)> <ID("{802267BB-BB35-46AF-9AD4-377D674239D7}")> <Caption("Invoice# Header")> <Access(AccessLevel.Customer)>
            Public Property InvoiceNumberHeader() As StringProperty
                Get
                    Return _InvoiceNumberHeader
                End Get
                Set(ByVal value As StringProperty)
                    _InvoiceNumberHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 31 is the first of three date column headers (31 to 33), each an independent
            ''' StringProperty.
            ''' </summary>
            <Ordinal(31)> <ID("{06EC72D4-74A6-41ED-86E9-4FF879B5C4D6}")> <Caption("Promised Date Header")> <Access(AccessLevel.Customer)>
            Public Property PromisedDateHeader() As StringProperty
                Get
                    Return _PromisedDateHeader
                End Get
                Set(ByVal value As StringProperty)
                    _PromisedDateHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 32 is the header for the ready date column.
            ''' </summary>
            <Ordinal(32)> <ID("{FB319D44-4A99-489A-847C-66B4E5528D98}")> <Caption("Ready Date Header")> <Access(AccessLevel.Customer)>
            Public Property ReadyDateHeader() As StringProperty
                Get
                    Return _ReadyDateHeader
                End Get
                Set(ByVal value As StringProperty)
                    _ReadyDateHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 33, the last of the date headers.
            ''' </summary>
            <Ordinal(33)> <ID("{BDC274D2-7BA8-41BE-8FC2-B224B96C691D}")> <Caption("Sold Date Header")> <Access(AccessLevel.Customer)>
            Public Property SoldDateHeader() As StringProperty
                Get
                    Return _SoldDateHeader
                End Get
                Set(ByVal value As StringProperty)
                    _SoldDateHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 34 is the price column header text. It sits directly before the PriceHidden
            ''' flag at 35.
            ''' </summary>
            <Ordinal(34)> <ID("{C7EC35D1-8584-424D-85DB-7085AED71802}")> <Caption("Price Header")> <Access(AccessLevel.Customer)>
            Public Property PriceHeader() As StringProperty
                Get
                    Return _PriceHeader
                End Get
                Set(ByVal value As StringProperty)
                    _PriceHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 35, a boolean placed among the string headers. It has its own GUID separate
            ''' from HideItemPrices at 57.
            ''' </summary>
            <Ordinal(35)> <ID("{7DB32920-49FF-4F8A-9A2E-7458416BE1F7}")> <Caption("Price Hidden")> <Access(AccessLevel.Customer)>
            Public Property PriceHidden() As BooleanProperty
                Get
                    Return _PriceHidden
                End Get
                Set(ByVal value As BooleanProperty)
                    _PriceHidden = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 36 is the header text for the item column.
            ''' </summary>
            <Ordinal(36)> <ID("{43D4348C-78B6-4FBA-A844-91A93159E0CB}")> <Caption("Item Header")> <Access(AccessLevel.Customer)>
            Public Property ItemHeader() As StringProperty
                Get
                    Return _ItemHeader
                End Get
                Set(ByVal value As StringProperty)
                    _ItemHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 37 is the last column header; the order labels begin at 38.
            ''' </summary>
            <Ordinal(37)> <ID("{CEC4C433-31BC-49D1-966C-A4074C98409F}")> <Caption("Product Details Header")> <Access(AccessLevel.Customer)>
            Public Property ProductDetailsHeader() As StringProperty
                Get
                    Return _ProductDetailsHeader
                End Get
                Set(ByVal value As StringProperty)
                    _ProductDetailsHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 38 is the first of the order-level labels.
            ''' </summary>
            <Ordinal(38)> <ID("{95F04C6C-9B8B-421A-9F23-09AAFF400A12}")> <Caption("Order Label")> <Access(AccessLevel.Customer)>
            Public Property OrderLabel() As StringProperty
                Get
                    Return _OrderLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 39. The caption is "Counter Label" without the Order prefix the property
            ''' name carries, so the two names must be matched through the ID or the ordinal.
            ''' </summary>
            <Ordinal(39)> <ID("{DAC3EB6C-016B-496B-BCFE-6F4F8197BC69}")> <Caption("Counter Label")> <Access(AccessLevel.Customer)>
            Public Property OrderCounterLabel() As StringProperty
                Get
                    Return _OrderCounterLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderCounterLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 40. Its caption also drops the Order prefix, giving "Delivery Label" for
            ''' OrderDeliveryLabel.
            ''' </summary>
            <Ordinal(40)> <ID("{073576C7-FFAB-4569-8317-E595DAF8F741}")> <Caption("Delivery Label")> <Access(AccessLevel.Customer)>
            Public Property OrderDeliveryLabel() As StringProperty
                Get
                    Return _OrderDeliveryLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderDeliveryLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 41. The caption "Locker Label" differs from the property name, and the text
            ''' is separate from the locker section labels at 54 to 56.
            ''' </summary>
            <Ordinal(41)> <ID("{4181429A-DC2B-47B0-A62B-21071F5712D7}")> <Caption("Locker Label")> <Access(AccessLevel.Customer)>
            Public Property OrderLockerLabel() As StringProperty
                Get
                    Return _OrderLockerLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderLockerLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 42 is the heading text for the coupon section.
            ''' </summary>
            <Ordinal(42)> <ID("{A11F3452-D61F-4980-BF9D-34C5A028ADE1}")> <Caption("Coupon Section Header")> <Access(AccessLevel.Customer)>
            Public Property CouponSectionHeader() As StringProperty
                Get
                    Return _CouponSectionHeader
                End Get
                Set(ByVal value As StringProperty)
                    _CouponSectionHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 43, the discount section heading, stored separately from the coupon heading.
            ''' </summary>
            <Ordinal(43)> <ID("{312B9F98-95FB-41AF-BFCF-48C8754781D0}")> <Caption("Discount Section Header")> <Access(AccessLevel.Customer)>
            Public Property DiscountSectionHeader() As StringProperty
                Get
                    Return _DiscountSectionHeader
                End Get
                Set(ByVal value As StringProperty)
                    _DiscountSectionHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 44. The caption is "Payment Section Header" while the property is
            ''' OrderPaymentSectionHeader.
            ''' </summary>
            <Ordinal(44)> <ID("{F2AA4AE8-8E6D-4DC6-8575-E3FCFC743195}")> <Caption("Payment Section Header")> <Access(AccessLevel.Customer)>
            Public Property OrderPaymentSectionHeader() As StringProperty
                Get
                    Return _OrderPaymentSectionHeader
                End Get
                Set(ByVal value As StringProperty)
                    _OrderPaymentSectionHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 45 holds the display text for one payment type only; no other payment type
            ''' text is declared in this class.
            ''' </summary>
            <Ordinal(45)> <ID("{A934EE97-7B20-4F7E-B62D-EAB4B993F916}")> <Caption("Payment Type Credit Card")> <Access(AccessLevel.Customer)>
            Public Property PaymentTypeCreditCard() As StringProperty
                Get
                    Return _PaymentTypeCreditCard
                End Get
                Set(ByVal value As StringProperty)
                    _PaymentTypeCreditCard = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 46 is distinct from OrderDetailsTotalLabel at 50, so the two totals texts
            ''' can differ.
            ''' </summary>
            <Ordinal(46)> <ID("{60772E39-224A-4494-8830-32282019453F}")> <Caption("Order Total Label")> <Access(AccessLevel.Customer)>
            Public Property OrderTotalLabel() As StringProperty
                Get
                    Return _OrderTotalLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderTotalLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 47 opens the four-label totals block (47 to 50).
            ''' </summary>
            <Ordinal(47)> <ID("{A0B45599-B2BC-4823-8DD1-019C7D16FD13}")> <Caption("Order Details Subtotal Label")> <Access(AccessLevel.Customer)>
            Public Property OrderDetailsSubtotalLabel() As StringProperty
                Get
                    Return _OrderDetailsSubtotalLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderDetailsSubtotalLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 48 is the enviro line label, placed between subtotal and tax.
            ''' </summary>
            <Ordinal(48)> <ID("{36A2A7DF-CA81-46B2-8B67-7768F35DCFDE}")> <Caption("Order Details Enviro Label")> <Access(AccessLevel.Customer)>
            Public Property OrderDetailsEnviroLabel() As StringProperty
                Get
                    Return _OrderDetailsEnviroLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderDetailsEnviroLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 49 is the tax line label.
            ''' </summary>
            <Ordinal(49)> <ID("{CB4341BA-B841-4B35-BBC4-1D61B36BAA1A}")> <Caption("Order Details Tax Label")> <Access(AccessLevel.Customer)>
            Public Property OrderDetailsTaxLabel() As StringProperty
                Get
                    Return _OrderDetailsTaxLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderDetailsTaxLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 50 closes the totals block and is independent of OrderTotalLabel.
            ''' </summary>
            <Ordinal(50)> <ID("{43357B8E-C596-4B78-BE5B-130A11D3A537}")> <Caption("Order Details Total Label")> <Access(AccessLevel.Customer)>
            Public Property OrderDetailsTotalLabel() As StringProperty
                Get
                    Return _OrderDetailsTotalLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderDetailsTotalLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 51 is the label for the piece count in the order details.
            ''' </summary>
            <Ordinal(51)> <ID("{75015C48-E7AB-4AD9-995A-9FE92A80D07C}")> <Caption("Order Details Pieces Label")> <Access(AccessLevel.Customer)>
            Public Property OrderDetailsPiecesLabel() As StringProperty
                Get
                    Return _OrderDetailsPiecesLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderDetailsPiecesLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 52 is the label text for a price shown as TBD. This class stores the text
            ''' only and decides nothing about when it is used.
            ''' </summary>
            <Ordinal(52)> <ID("{EFA11B00-B4FF-4B4D-A815-E49BD3E8828A}")> <Caption("Order Details Price TBD Label")> <Access(AccessLevel.Customer)>
            Public Property OrderDetailsPriceTBDLabel() As StringProperty
                Get
                    Return _OrderDetailsPriceTBDLabel
                End Get
                Set(ByVal value As StringProperty)
                    _OrderDetailsPriceTBDLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 53. The format is kept as free text, and nothing here checks that it is a
            ''' valid date format string.
            ''' </summary>
            <Ordinal(53)> <ID("{12E42BA5-2E11-459F-A9B9-7E1259B85FC7}")> <Caption("Order Promised Date Format")> <Access(AccessLevel.Customer)>
            Public Property OrderPromisedDateFormat() As StringProperty
                Get
                    Return _OrderPromisedDateFormat
                End Get
                Set(ByVal value As StringProperty)
                    ' An invalid or empty format is stored without complaint, so any failure would
                    ' only appear wherever the text is later applied.
                    _OrderPromisedDateFormat = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 54 is the first of three locker labels (54 to 56).
            ''' </summary>
            <Ordinal(54)> <ID("{672C3943-4E98-4BC8-B3FC-21C05951BECE}")> <Caption("Locker Section Header")> <Access(AccessLevel.Customer)>
            Public Property LockerSectionHeader() As StringProperty
                Get
                    Return _LockerSectionHeader
                End Get
                Set(ByVal value As StringProperty)
                    _LockerSectionHeader = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 55 is the label placed beside the locker number.
            ''' </summary>
            <Ordinal(55)> <ID("{F7C4C027-461E-4FAC-8D8E-6284EC8D8555}")> <Caption("Locker Number Label")> <Access(AccessLevel.Customer)>
            Public Property LockerNumberLabel() As StringProperty
                Get
                    Return _LockerNumberLabel
                End Get
                Set(ByVal value As StringProperty)
                    _LockerNumberLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 56 is the label for the locker PIN. Only the label text lives here, never a
            ''' PIN value.
            ''' </summary>
            <Ordinal(56)> <ID("{B16207F0-623A-4DC0-BF1D-63F0D5CF23D5}")> <Caption("Locker PIN Label")> <Access(AccessLevel.Customer)>
            Public Property LockerPINLabel() As StringProperty
                Get
                    Return _LockerPINLabel
                End Get
                Set(ByVal value As StringProperty)
                    _LockerPINLabel = value
                End Set
            End Property

            ''' <summary>
            ''' Ordinal 57, the highest in this file, and a second price-hiding boolean alongside
            ''' PriceHidden at 35.
            ''' </summary>
            <Ordinal(57)> <ID("{FB2110D3-8524-481D-981C-0FA1BB8F5438}")> <Caption("Hide Item Prices")> <Access(AccessLevel.Customer)>
            Public Property HideItemPrices() As BooleanProperty
                Get
                    Return _HideItemPrices
                End Get
                Set(ByVal value As BooleanProperty)
                    ' As with every setter here, nothing keeps this flag and PriceHidden in
                    ' agreement.
                    _HideItemPrices = value
                End Set
            End Property
        End Class

    End Class
End Class
End Namespace
