' Holds default settings for an orders view as three nested containers. AppSettings contains
' ViewSettingsNode, which contains ViewSettingsOrdersNode, and each one inherits
' SPOT.AppFramework.MetaStoreContainer. The innermost constructor first gives each setting a typed
' property object (string, color, double, font, image or boolean) that carries its default. It
' then calls SetValueAsEmpty at ValueLevel.Default on fifteen of the styling properties, so that
' second pass depends on the first having created those objects. Each public property is a plain
' get/set over a private backing field, marked with Access, ID, Caption and Ordinal attributes,
' and the image properties also carry a Tag of "DPI".
Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits SPOT.AppFramework.MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits SPOT.AppFramework.MetaStoreContainer

        Partial Public Class ViewSettingsOrdersNode
            Inherits SPOT.AppFramework.MetaStoreContainer

            ''' <summary>
            ''' Runs in two passes. The first pass builds a new property object with its default for
            ''' each setting. The second pass, from TabEntryFont onward, calls SetValueAsEmpty only
            ''' on the tab and table colors, fonts and the highlight alpha. Captions, icons, hidden
            ''' flags and the date format keep their defaults. The passes must stay in this order,
            ''' because calling SetValueAsEmpty on a field not yet assigned would dereference
            ''' Nothing and throw a NullReferenceException. A new styling setting that should also
            ''' be emptied needs both an assignment in the first pass and a call in the second.
            ''' </summary>
            Public Sub New()
                ' Each StringProperty in this constructor takes its default text first, Nothing
                ' second and False third, so only the first argument differs between them.
                Me.ViewTitle = New SPOT.AppFramework.StringProperty("My Orders", Nothing, False)
                Me.SelectStoreCaption = New SPOT.AppFramework.StringProperty("Select Store", Nothing, False)
                ' A raw integer is cast to DALTETECColor here instead of naming a member. The value
                ' is emptied at the end of the constructor.
                Me.TabEntryStandardBackgroundColor = New SPOT.AppFramework.ColorProperty(CType(&HE0E0E0, SPOT.AppFramework.DALTETECColor), "", False)
                ' Color, boolean and font properties take an empty string as their second argument
                ' where string properties take Nothing. Each still takes False as the third
                ' argument.
                Me.TabEntryStandardForegroundColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkBlue, "", False)
                ' A raw integer is cast to DALTETECColor, as with the standard background. This
                ' value is also emptied at the end of the constructor.
                Me.TabEntrySelectedBackgroundColor = New SPOT.AppFramework.ColorProperty(CType(&H60AA, SPOT.AppFramework.DALTETECColor), "", False)
                Me.TabEntrySelectedForegroundColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.White, "", False)
                ' The only DoubleProperty here and the only property built with a single argument.
                ' Its 0.25 default is among the values emptied in the second pass.
                Me.TabEntryHighlightedAlpha = New SPOT.AppFramework.DoubleProperty(0.25)
                ' Font defaults come from DALTETECFonts members rather than from the
                ' SPOT.AppFramework namespace used for the colors. This is also the first property
                ' the second pass empties.
                Me.TabEntryFont = New SPOT.AppFramework.FontProperty(DALTETECFonts.FieldTextLight, "", False)
                Me.InProcessCaption = New SPOT.AppFramework.StringProperty("In-Process", Nothing, False)
                ' Icon paths use a backslash under Orders and pair an Unselected and a Selected
                ' image for each tab: suffix 1 for in-process, 2 for ready and 3 for returned.
                ' Both trailing arguments are 0 for every image in this constructor.
                Me.InProcessUnselectedIcon = New SPOT.AppFramework.ImageProperty("Orders\BasketUnselected1", 0, 0)
                Me.InProcessSelectedIcon = New SPOT.AppFramework.ImageProperty("Orders\BasketSelected1", 0, 0)
                ' Each of the three tabs has its own hidden flag, and all three default to False.
                ' None of them is emptied in the second pass, so each keeps False until replaced.
                Me.InProcessHidden = New SPOT.AppFramework.BooleanProperty(False, "", False)
                Me.ReadyCaption = New SPOT.AppFramework.StringProperty("Ready for Pickup", Nothing, False)
                Me.ReadyUnselectedIcon = New SPOT.AppFramework.ImageProperty("Orders\BasketUnselected2", 0, 0)
                Me.ReadySelectedIcon = New SPOT.AppFramework.ImageProperty("Orders\BasketSelected2", 0, 0)
                Me.ReadyHidden = New SPOT.AppFramework.BooleanProperty(False, "", False)
                Me.ReturnedCaption = New SPOT.AppFramework.StringProperty("Returned", Nothing, False)
                Me.ReturnedUnselectedIcon = New SPOT.AppFramework.ImageProperty("Orders\BasketUnselected3", 0, 0)
                Me.ReturnedSelectedIcon = New SPOT.AppFramework.ImageProperty("Orders\BasketSelected3", 0, 0)
                Me.ReturnedHidden = New SPOT.AppFramework.BooleanProperty(False, "", False)
                ' The table header colors and font set from here are emptied in the second pass.
                ' So are the entry colors, the entry fonts and both separator colors that follow.
                Me.TableHeaderForegroundColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.White, "", False)
                Me.TableHeaderBackgroundColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkGray, "", False)
                Me.TableHeaderFont = New SPOT.AppFramework.FontProperty(DALTETECFonts.TableHeaderTextBold, "", False)
                Me.TableEntryStandardFont = New SPOT.AppFramework.FontProperty(DALTETECFonts.TableEntryTitleSemibold, "", False)
                Me.TableEntryStandardColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkGray, "", False)
                Me.TableEntryHighlightedFont = New SPOT.AppFramework.FontProperty(DALTETECFonts.TableEntryTitleSemibold, "", False)
                Me.TableEntryHighlightedColor = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.DarkBlue, "", False)
                ' Derived from the Gray member through WithAlpha(0.8) rather than taken as a plain
                ' member or a cast integer. It is emptied later along with the other separator
                ' color.
                Me.TableEntrySeparatorColor1 = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.Gray.WithAlpha(0.8), "", False)
                Me.TableEntrySeparatorColor2 = New SPOT.AppFramework.ColorProperty(SPOT.AppFramework.DALTETECColor.White, "", False)
                Me.InvoiceNumberHeader = New SPOT.AppFramework.StringProperty("Invoice#", Nothing, False)
                Me.PromisedDateHeader = New SPOT.AppFramework.StringProperty("Promised", Nothing, False)
                Me.ReadyDateHeader = New SPOT.AppFramework.StringProperty("Completed", Nothing, False)
                ' SoldDateHeader defaults to "Returned", the same text as ReturnedCaption. They
                ' are separate objects, so changing one default leaves the other unchanged.
                Me.SoldDateHeader = New SPOT.AppFramework.StringProperty("Returned", Nothing, False)
                Me.PriceHeader = New SPOT.AppFramework.StringProperty("Price", Nothing, False)
                ' PriceHidden here and HideItemPrices further down are two distinct boolean
                ' settings, each defaulting to False. Neither is emptied in the second pass.
                Me.PriceHidden = New SPOT.AppFramework.BooleanProperty(False, "", False)
                Me.ItemHeader = New SPOT.AppFramework.StringProperty("Item", Nothing, False)
                Me.ProductDetailsHeader = New SPOT.AppFramework.StringProperty("Product Details", Nothing, False)
                Me.OrderLabel = New SPOT.AppFramework.StringProperty("ORDER", Nothing, False)
                Me.OrderCounterLabel = New SPOT.AppFramework.StringProperty("COUNTER ORDER", Nothing, False)
                Me.OrderDeliveryLabel = New SPOT.AppFramework.StringProperty("DELIVERY ORDER", Nothing, False)
                Me.OrderLockerLabel = New SPOT.AppFramework.StringProperty("LOCKER ORDER", Nothing, False)
                Me.CouponSectionHeader = New SPOT.AppFramework.StringProperty("Coupons", Nothing, False)
                Me.DiscountSectionHeader = New SPOT.AppFramework.StringProperty("Discount", Nothing, False)
                Me.OrderPaymentSectionHeader = New SPOT.AppFramework.StringProperty("PAYMENT DATE", Nothing, False)
                Me.PaymentTypeCreditCard = New SPOT.AppFramework.StringProperty("CREDIT CARD", Nothing, False)
                Me.OrderTotalLabel = New SPOT.AppFramework.StringProperty("TOTAL AMOUNT", Nothing, False)
                Me.OrderDetailsSubtotalLabel = New SPOT.AppFramework.StringProperty("Sub Total:", Nothing, False)
                Me.OrderDetailsEnviroLabel = New SPOT.AppFramework.StringProperty("Enviro:", Nothing, False)
                Me.OrderDetailsTaxLabel = New SPOT.AppFramework.StringProperty("Tax:", Nothing, False)
                Me.OrderDetailsTotalLabel = New SPOT.AppFramework.StringProperty("Total:", Nothing, False)
                Me.OrderDetailsPiecesLabel = New SPOT.AppFramework.StringProperty("Pcs", Nothing, False)
                Me.OrderDetailsPriceTBDLabel = New SPOT.AppFramework.StringProperty("TBD", Nothing, False)
                ' A .NET custom date and time format. MM, dd and yy give a two-digit month, day
                ' and year; hh gives a 12-hour hour with a leading zero, mm gives minutes and tt
                ' gives the AM/PM designator. A time of 14:05 therefore renders its time part as
                ' "02:05 PM". Case matters: MM is month and mm is minutes.
                Me.OrderPromisedDateFormat = New SPOT.AppFramework.StringProperty("MM/dd/yy hh:mm tt", Nothing, False)
                Me.LockerSectionHeader = New SPOT.AppFramework.StringProperty("LOCKER", Nothing, False)
                Me.LockerNumberLabel = New SPOT.AppFramework.StringProperty("Locker Number", Nothing, False)
                Me.LockerPINLabel = New SPOT.AppFramework.StringProperty("Locker PIN", Nothing, False)
                Me.HideItemPrices = New SPOT.AppFramework.BooleanProperty(False, "", False)
                ' Second pass: fifteen calls, each on an object created in the first pass, passing
                ' ValueLevel.Default and two empty strings. They cover the tab font, the highlight
                ' alpha and the four tab colors, then the table header colors and font, both
                ' separator colors, and the standard and highlighted entry colors and fonts. These
                ' calls run in a different order from the assignments in the first pass.
                Me.TabEntryFont.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TabEntryHighlightedAlpha.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TabEntrySelectedForegroundColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TabEntrySelectedBackgroundColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TabEntryStandardForegroundColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TabEntryStandardBackgroundColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                ' Table styling starts here and is emptied in the same way as the tab styling just
                ' above.
                Me.TableHeaderBackgroundColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TableHeaderFont.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TableHeaderForegroundColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TableEntrySeparatorColor1.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TableEntrySeparatorColor2.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TableEntryStandardColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TableEntryStandardFont.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                Me.TableEntryHighlightedColor.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
                ' Last call of the second pass. Any property not named in these fifteen calls
                ' keeps the default it was given in the first pass.
                Me.TableEntryHighlightedFont.SetValueAsEmpty(SPOT.AppFramework.ValueLevel.Default, String.Empty, String.Empty)
            End Sub

            ''' <summary>
            ''' Each property from here down follows this pattern: Access set to ReadWrite, a fixed
            ''' ID string, a display Caption and an Ordinal, all over a private backing field. The
            ''' Ordinals of the properties declared here run from 1 to 17 in declaration order.
            ''' </summary>
            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{8066BE2D-DD7B-49B5-9405-39264F177736}")> _
            <SPOT.AppFramework.Caption("View Title")> _
            <SPOT.AppFramework.Ordinal(1)> _
            Public Property ViewTitle As SPOT.AppFramework.StringProperty
                Get
                    ' Returns the object built in the constructor unless the setter has since
                    ' replaced it.
                    Return Me._ViewTitle
                End Get
                Set(value As SPOT.AppFramework.StringProperty)
                    ' Stores the reference with no check, so Nothing is accepted as well.
                    ' Replacing a styling property this way discards the object the constructor
                    ' emptied, and the new object's own state applies instead.
                    Me._ViewTitle = value
                End Set
            End Property
            Private _ViewTitle As SPOT.AppFramework.StringProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{39075D05-557C-41F9-954F-BEC793C68F8D}")> _
            <SPOT.AppFramework.Caption("Select Store Caption")> _
            <SPOT.AppFramework.Ordinal(2)> _
            Public Property SelectStoreCaption As SPOT.AppFramework.StringProperty
                Get
                    Return Me._SelectStoreCaption
                End Get
                Set(value As SPOT.AppFramework.StringProperty)
                    Me._SelectStoreCaption = value
                End Set
            End Property
            Private _SelectStoreCaption As SPOT.AppFramework.StringProperty

            ''' <summary>
            ''' Backs the setting that the constructor built from a cast integer and then emptied. A
            ''' later assignment through the setter replaces that emptied object.
            ''' </summary>
            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{77B81477-5A04-428C-92F0-BEB2DDE15994}")> _
            <SPOT.AppFramework.Caption("Tab Entry Standard Background Color")> _
            <SPOT.AppFramework.Ordinal(3)> _
            Public Property TabEntryStandardBackgroundColor As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._TabEntryStandardBackgroundColor
                End Get
                Set(value As SPOT.AppFramework.ColorProperty)
                    Me._TabEntryStandardBackgroundColor = value
                End Set
            End Property
            Private _TabEntryStandardBackgroundColor As SPOT.AppFramework.ColorProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{E287EEAD-2B14-448F-85EB-AA852D0C76CF}")> _
            <SPOT.AppFramework.Caption("Tab Entry Standard Foreground Color")> _
            <SPOT.AppFramework.Ordinal(4)> _
            Public Property TabEntryStandardForegroundColor As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._TabEntryStandardForegroundColor
                End Get
                Set(value As SPOT.AppFramework.ColorProperty)
                    Me._TabEntryStandardForegroundColor = value
                End Set
            End Property
            Private _TabEntryStandardForegroundColor As SPOT.AppFramework.ColorProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{100F97CC-875F-4475-B4F0-F39DFE47198C}")> _
            <SPOT.AppFramework.Caption("Tab Entry Selected Background Color")> _
            <SPOT.AppFramework.Ordinal(5)> _
            Public Property TabEntrySelectedBackgroundColor As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._TabEntrySelectedBackgroundColor
                End Get
                Set(value As SPOT.AppFramework.ColorProperty)
                    Me._TabEntrySelectedBackgroundColor = value
                End Set
            End Property
            Private _TabEntrySelectedBackgroundColor As SPOT.AppFramework.ColorProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{8799C195-1EA5-4518-9EAA-2C5D1D167E4F}")> _
            <SPOT.AppFramework.Caption("Tab Entry Selected Foreground Color")> _
            <SPOT.AppFramework.Ordinal(6)> _
            Public Property TabEntrySelectedForegroundColor As SPOT.AppFramework.ColorProperty
                Get
                    Return Me._TabEntrySelectedForegroundColor
                End Get
                Set(value As SPOT.AppFramework.ColorProperty)
                    Me._TabEntrySelectedForegroundColor = value
                End Set
            End Property
            Private _TabEntrySelectedForegroundColor As SPOT.AppFramework.ColorProperty

            ''' <summary>
            ''' Typed as DoubleProperty, so any replacement must be a DoubleProperty too. Nothing in
            ''' this class limits its value to a range, including the 0.25 default.
            ''' </summary>
            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{BC86A769-91DC-4899-8CA9-134C36ED4DC8}")> _
            <SPOT.AppFramework.Caption("Tab Entry Highlighted Alpha")> _
            <SPOT.AppFramework.Ordinal(7)> _
            Public Property TabEntryHighlightedAlpha As SPOT.AppFramework.DoubleProperty
                Get
                    Return Me._TabEntryHighlightedAlpha
                End Get
                Set(value As SPOT.AppFramework.DoubleProperty)
                    Me._TabEntryHighlightedAlpha = value
                End Set
            End Property
            Private _TabEntryHighlightedAlpha As SPOT.AppFramework.DoubleProperty

            ''' <summary>
            ''' Typed as FontProperty. Only the object created in the constructor went through
            ''' SetValueAsEmpty, so a font assigned later arrives in whatever state it was built
            ''' with.
            ''' </summary>
            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{59BE3816-9B0D-402D-927B-06C1217F17A1}")> _
            <SPOT.AppFramework.Caption("Tab Entry Font")> _
            <SPOT.AppFramework.Ordinal(8)> _
            Public Property TabEntryFont As SPOT.AppFramework.FontProperty
                Get
                    Return Me._TabEntryFont
                End Get
                Set(value As SPOT.AppFramework.FontProperty)
                    Me._TabEntryFont = value
                End Set
            End Property
            Private _TabEntryFont As SPOT.AppFramework.FontProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{A794DB09-5F80-4CA3-AF86-2612441C379D}")> _
            <SPOT.AppFramework.Caption("In Process Caption")> _
            <SPOT.AppFramework.Ordinal(9)> _
            Public Property InProcessCaption As SPOT.AppFramework.StringProperty
                Get
                    Return Me._InProcessCaption
                End Get
                Set(value As SPOT.AppFramework.StringProperty)
                    Me._InProcessCaption = value
                End Set
            End Property
            Private _InProcessCaption As SPOT.AppFramework.StringProperty

            ''' <summary>
            ''' The Tag attribute with "DPI" appears only on ImageProperty members. That means this
            ''' icon and the three other icons through Ordinal 15.
            ''' </summary>
            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{CA8CFCB3-4620-4E8C-BDF6-4F673A376420}")> _
            <SPOT.AppFramework.Caption("In Process Unselected Icon")> _
            <SPOT.AppFramework.Ordinal(10)> _
            <SPOT.AppFramework.Tag("DPI")> _
            Public Property InProcessUnselectedIcon As SPOT.AppFramework.ImageProperty
                Get
                    Return Me._InProcessUnselectedIcon
                End Get
                Set(value As SPOT.AppFramework.ImageProperty)
                    Me._InProcessUnselectedIcon = value
                End Set
            End Property
            Private _InProcessUnselectedIcon As SPOT.AppFramework.ImageProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{AED40084-7464-43A1-BCAB-1CD6F442C962}")> _
            <SPOT.AppFramework.Caption("In Process Selected Icon")> _
            <SPOT.AppFramework.Ordinal(11)> _
            <SPOT.AppFramework.Tag("DPI")> _
            Public Property InProcessSelectedIcon As SPOT.AppFramework.ImageProperty
                Get
                    Return Me._InProcessSelectedIcon
                End Get
                Set(value As SPOT.AppFramework.ImageProperty)
                    Me._InProcessSelectedIcon = value
                End Set
            End Property
            Private _InProcessSelectedIcon As SPOT.AppFramework.ImageProperty

            ''' <summary>
            ''' The in-process caption, its two icons and this hidden flag take Ordinals 9 to 12.
            ''' The ready group repeats the same layout at Ordinals 13 to 16.
            ''' </summary>
            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{9C3860F6-B4DD-4209-A104-FB8289DC0CC0}")> _
            <SPOT.AppFramework.Caption("In Process Hidden")> _
            <SPOT.AppFramework.Ordinal(12)> _
            Public Property InProcessHidden As SPOT.AppFramework.BooleanProperty
                Get
                    Return Me._InProcessHidden
                End Get
                Set(value As SPOT.AppFramework.BooleanProperty)
                    Me._InProcessHidden = value
                End Set
            End Property
            Private _InProcessHidden As SPOT.AppFramework.BooleanProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{07CD23C7-A762-4AAF-ABFC-0CE9930263BC}")> _
            <SPOT.AppFramework.Caption("Ready Caption")> _
            <SPOT.AppFramework.Ordinal(13)> _
            Public Property ReadyCaption As SPOT.AppFramework.StringProperty
                Get
                    Return Me._ReadyCaption
                End Get
                Set(value As SPOT.AppFramework.StringProperty)
                    Me._ReadyCaption = value
                End Set
            End Property
            Private _ReadyCaption As SPOT.AppFramework.StringProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{303BE6A5-42D8-415E-B823-E61A889A9B92}")> _
            <SPOT.AppFramework.Caption("Ready Unselected Icon")> _
            <SPOT.AppFramework.Ordinal(14)> _
            <SPOT.AppFramework.Tag("DPI")> _
            Public Property ReadyUnselectedIcon As SPOT.AppFramework.ImageProperty
                Get
                    Return Me._ReadyUnselectedIcon
                End Get
                Set(value As SPOT.AppFramework.ImageProperty)
                    Me._ReadyUnselectedIcon = value
                End Set
            End Property
            Private _ReadyUnselectedIcon As SPOT.AppFramework.ImageProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{0BE313A2-1DD4-41FD-ABEB-0EA1ABD89CCF}")> _
            <SPOT.AppFramework.Caption("Ready Selected Icon")> _
            <SPOT.AppFramework.Ordinal(15)> _
            <SPOT.AppFramework.Tag("DPI")> _
            Public Property ReadySelectedIcon As SPOT.AppFramework.ImageProperty
                Get
                    Return Me._ReadySelectedIcon
                End Get
                Set(value As SPOT.AppFramework.ImageProperty)
                    Me._ReadySelectedIcon = value
                End Set
            End Property
            Private _ReadySelectedIcon As SPOT.AppFramework.ImageProperty

            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{BB4677D9-C369-4D6D-8263-2AFB79422CC4}")> _
            <SPOT.AppFramework.Caption("Ready Hidden")> _
            <SPOT.AppFramework.Ordinal(16)> _
            Public Property ReadyHidden As SPOT.AppFramework.BooleanProperty
                Get
                    Return Me._ReadyHidden
                End Get
                Set(value As SPOT.AppFramework.BooleanProperty)
                    Me._ReadyHidden = value
                End Set
            End Property
            Private _ReadyHidden As SPOT.AppFramework.BooleanProperty

            ''' <summary>
            ''' Ordinal 17, the last one declared here. The constructor also assigns
            ''' ReturnedUnselectedIcon, ReturnedSelectedIcon and ReturnedHidden, and none of those
            ''' three is emptied.
            ''' </summary>
            <SPOT.AppFramework.Access(SPOT.AppFramework.AccessLevel.ReadWrite)> _
            <SPOT.AppFramework.ID("{08C32220-DF25-4B2F-B5E0-8877F5198075}")> _
            <SPOT.AppFramework.Caption("Returned Caption")> _
            <SPOT.AppFramework.Ordinal(17)> _
            Public Property ReturnedCaption As SPOT.AppFramework.StringProperty
                Get
                    Return Me._ReturnedCaption
                End Get
                Set(value As SPOT.AppFramework.StringProperty)
                    Me._ReturnedCaption = value
                End Set
            End Property
            Private _ReturnedCaption As SPOT.AppFramework.StringProperty

        End Class

    End Class

End Class
End Namespace
