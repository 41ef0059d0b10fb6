' Declares the default text, colors and font for the view where a customer says they are on their
' way to pick up orders. AppSettings and ViewSettingsNode are partial, so this file adds only the
' nested ViewSettingsOnMyWayNode to them. The constructor gives every property a default, so a new
' node can be read before anything overrides it. Each property also carries Ordinal, ID, Caption
' and Access attributes that describe it to whatever enumerates MetaStoreContainer members.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Like its enclosing classes, this node inherits MetaStoreContainer, so its typed
            ''' property objects are grouped as one settings container under the view settings node.
            ''' </summary>
            Public Class ViewSettingsOnMyWayNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Assigns a default to all 23 properties, so none of them is Nothing after
                ''' construction. The text properties pass Nothing and False after the default,
                ''' while the font and color properties pass an empty string and False. Keep this
                ''' pattern when adding a property, or the new value stays Nothing until something
                ''' else sets it.
                ''' </summary>
                Public Sub New()
                    Me.ViewTitle = New StringProperty("I Am On My Way", Nothing, False)
                    Me.SelectTimeCaption = New StringProperty("I will be there in...", Nothing, False)
                    Me.TimeIntervalHereCaption = New StringProperty("Here", Nothing, False)
                    Me.TimeIntervalMinutesCaption = New StringProperty("Minutes", Nothing, False)
                    ' The font default is built from a FontInfo holding the family name "OpenSans"
                    ' and the size 17.0. This is the only FontProperty in the node.
                    Me.TimeIntervalMinutesFont = New FontProperty(New FontInfo("OpenSans", 17.0), "", False)
                    Me.OrdersInfoCaption = New StringProperty("Orders Info", Nothing, False)
                    ' The two bar colors come from DALTETECColor: dark gray for the bar and white
                    ' for its text. They are set as a pair, so changing one may require changing
                    ' the other to keep the text readable.
                    Me.OrdersInfoBarColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
                    Me.OrdersInfoBarTextColor = New ColorProperty(DALTETECColor.White, "", False)
                    Me.OrderCountCaption = New StringProperty("Order Count:", Nothing, False)
                    Me.PieceCountCaption = New StringProperty("Piece Count:", Nothing, False)
                    Me.TotalDueCaption = New StringProperty("Total Due:", Nothing, False)
                    Me.OnMyWayButtonCaption = New StringProperty("ON MY WAY", Nothing, False)
                    Me.ReadyOrdersButtonCaption = New StringProperty("READY ORDER LIST", Nothing, False)
                    Me.CreditCardsButtonCaption = New StringProperty("ADD / UPDATE CREDIT CARD", Nothing, False)
                    ' The response popup title and message are stored as separate properties, so
                    ' each can be changed without touching the other.
                    Me.OnMyWayResponsePopupTitle = New StringProperty("On My Way", Nothing, False)
                    Me.OnMyWayResponsePopupMessage = New StringProperty("We'll have your order ready. See you soon!", Nothing, False)
                    ' All three store-hours popups have the same default title, "Hours of
                    ' Operation". They are still three independent properties, so changing one
                    ' title leaves the other two as they are.
                    Me.StoreIsCurrentlyClosedTitle = New StringProperty("Hours of Operation", Nothing, False)
                    Me.StoreIsCurrentlyClosedMessage = New StringProperty("Sorry, the store is currently closed.", Nothing, False)
                    Me.StoreIsWillBeClosedTitle = New StringProperty("Hours of Operation", Nothing, False)
                    Me.StoreIsWillBeClosedMessage = New StringProperty("Sorry, the store will be closing prior to your requested pickup time.", Nothing, False)
                    Me.StoreIsAboutToCloseTitle = New StringProperty("Hours of Operation", Nothing, False)
                    ' The message has composite-format placeholders: {0} for the minutes until
                    ' closing and {1} for the time to arrive by. If it is formatted with 15 and
                    ' "6:00 PM", it reads "The store will be closing in 15 minutes.  Please arrive
                    ' prior to 6:00 PM to complete your pickup.  Thank you." An override that
                    ' drops or renumbers a placeholder changes what those arguments fill.
                    Me.StoreIsAboutToCloseMessage = New StringProperty("The store will be closing in {0} minutes.  Please arrive prior to {1} to complete your pickup.  Thank you.", Nothing, False)
                    Me.PaymentAmountTitle = New StringProperty("Payment Amount", Nothing, False)
                    ' {0} is the only placeholder and takes the amount due. Formatted with
                    ' "$12.50", it reads "There will be an amount due of $12.50 when you arrive".
                    Me.PaymentAmountMessage = New StringProperty("There will be an amount due of {0} when you arrive", Nothing, False)
                End Sub

                ''' <summary>
                ''' Every property in this node follows the same four-attribute pattern: Ordinal, a
                ''' GUID string in ID, a display Caption and an Access level. The Caption text
                ''' repeats the property name with spaces, as in "View Title".
                ''' </summary>
                <Ordinal(1)>
                <ID("{CF30B546-D362-42FF-805D-7FD9B5C38D9D}")>
                <Caption("View Title")>
                <Access(AccessLevel.Customized)>
                Public Property ViewTitle As StringProperty

                <Ordinal(2)>
                <ID("{30425F35-9947-4DAA-B3EE-219B4B6B7EA6}")>
                <Caption("Select Time Caption")>
                <Access(AccessLevel.Customized)>
                Public Property SelectTimeCaption As StringProperty

                <Ordinal(2)>
                <ID("{E03367BF-3267-4C37-9A87-3F493EA31581}")>
                <Caption("Time Interval Here Caption")>
                <Access(AccessLevel.Customized)>
                Public Property TimeIntervalHereCaption As StringProperty

                <Ordinal(3)>
                <ID("{FBBA11EA-3A36-4B17-B500-3160E8A0491F}")>
                <Caption("Time Interval Minutes Caption")>
                <Access(AccessLevel.Customized)>
                Public Property TimeIntervalMinutesCaption As StringProperty

                ''' <summary>
                ''' This is the only property in the node marked AccessLevel.Fixed. All the others
                ''' use AccessLevel.Customized.
                ''' </summary>
                <Ordinal(4)>
                <ID("{FC0E3A19-3E52-4158-975E-D03319B2CA0C}")>
                <Caption("Time Interval Minutes Font")>
                <Access(AccessLevel.Fixed)>
                Public Property TimeIntervalMinutesFont As FontProperty

                <Ordinal(5)>
                <ID("{699C74EE-EFA7-4760-8A8B-1D7705EBE9D3}")>
                <Caption("Orders Info Caption")>
                <Access(AccessLevel.Customized)>
                Public Property OrdersInfoCaption As StringProperty

                ''' <summary>
                ''' This is typed as ColorProperty, not StringProperty. Its value is a
                ''' DALTETECColor, not text.
                ''' </summary>
                <Ordinal(6)>
                <ID("{DA46DCD2-DB33-466A-9293-D479A523B8BB}")>
                <Caption("Orders Info Bar Color")>
                <Access(AccessLevel.Customized)>
                Public Property OrdersInfoBarColor As ColorProperty

                <Ordinal(7)>
                <ID("{44D3779E-9201-42C9-988C-D1D5F2CCE929}")>
                <Caption("Orders Info Bar Text Color")>
                <Access(AccessLevel.Customized)>
                Public Property OrdersInfoBarTextColor As ColorProperty

                <Ordinal(8)>
                <ID("{32D5F6CC-55FB-4732-B1AE-A8A81BBF109E}")>
                <Caption("Order Count Caption")>
                <Access(AccessLevel.Customized)>
                Public Property OrderCountCaption As StringProperty

                <Ordinal(9)>
                <ID("{B3C0E5C9-6419-4499-A588-30DA2F697F53}")>
                <Caption("Piece Count Caption")>
                <Access(AccessLevel.Customized)>
                Public Property PieceCountCaption As StringProperty

                <Ordinal(10)>
                <ID("{42BC38C7-C396-43DE-A93B-C20DE0C07EC3}")>
                <Caption("Total Due Caption")>
                <Access(AccessLevel.Customized)>
                Public Property TotalDueCaption As StringProperty

                ''' <summary>
                ''' The three button captions default to upper case. The other captions default to
                ''' mixed case.
                ''' </summary>
                <Ordinal(11)>
                <ID("{A7AD7355-F41A-41CC-BA4F-9F438155C101}")>
                <Caption("On My Way Button Caption")>
                <Access(AccessLevel.Customized)>
                Public Property OnMyWayButtonCaption As StringProperty

                <Ordinal(12)>
                <ID("{7DE8569A-2233-4D8E-A8D5-3442A73C7DC9}")>
                <Caption("Ready Orders Button Caption")>
                <Access(AccessLevel.Customized)>
                Public Property ReadyOrdersButtonCaption As StringProperty

                <Ordinal(13)>
                <ID("{1E1663A6-33C2-43F8-98E4-48767A67CA25}")>
                <Caption("Credit Cards Button Caption")>
                <Access(AccessLevel.Customized)>
                Public Property CreditCardsButtonCaption As StringProperty

                <Ordinal(14)>
                <ID("{C4843007-F05F-46DF-921C-25D92BEC221C}")>
                <Caption("On My Way Response Popup Title")>
                <Access(AccessLevel.Customized)>
                Public Property OnMyWayResponsePopupTitle As StringProperty

                <Ordinal(15)>
                <ID("{D7D187F0-601E-4F68-B453-EB694B880C6A}")>
                <Caption("On My Way Response Popup Message")>
                <Access(AccessLevel.Customized)>
                Public Property OnMyWayResponsePopupMessage As StringProperty

                ''' <summary>
                ''' This pair belongs to the popup for a store that is closed now. The pairs that
                ''' follow cover a store that will close before the requested pickup time and a
                ''' store that will close soon.
                ''' </summary>
                <Ordinal(16)>
                <ID("{55330363-FFB2-49A9-9BCF-86EB16E27EB0}")>
                <Caption("Store Is Currently Closed Title")>
                <Access(AccessLevel.Customized)>
                Public Property StoreIsCurrentlyClosedTitle As StringProperty

                <Ordinal(17)>
                <ID("{6B77F1B7-E857-4E02-BFC5-89CB5FFC5D3E}")>
                <Caption("Store Is Currently Closed Message")>
                <Access(AccessLevel.Customized)>
                Public Property StoreIsCurrentlyClosedMessage As StringProperty

                ''' <summary>
                ''' The property name and its caption both read "Store Is Will Be Closed". They are
                ''' used as they stand, so code that looks the property up by name must spell it
                ''' this way.
                ''' </summary>
                <Ordinal(18)>
                <ID("{2AC1B593-8AE6-4A9F-9EEA-99E1C748B667}")>
                <Caption("Store Is Will Be Closed Title")>
                <Access(AccessLevel.Customized)>
                Public Property StoreIsWillBeClosedTitle As StringProperty

                <Ordinal(19)>
                <ID("{C9CDBD3F-155B-4BD2-B8D9-830F43185D38}")>
                <Caption("Store Is Will Be Closed Message")>
                <Access(AccessLevel.Customized)>
                Public Property StoreIsWillBeClosedMessage As StringProperty

                ''' <summary>
                ''' The default message paired with this title has the two format placeholders
                ''' described at the constructor.
                ''' </summary>
                <Ordinal(20)>
                <ID("{8E383820-F03F-42D9-8F73-C3815FD4EA11}")>
                <Caption("Store Is About To Close Title")>
                <Access(AccessLevel.Customized)>
                Public Property StoreIsAboutToCloseTitle As StringProperty

                <Ordinal(21)>
                <ID("{A912C1BE-B559-4A1B-990A-D74805ECF113}")>
                <Caption("Store Is About To Close Message")>
                <Access(AccessLevel.Customized)>
                Public Property StoreIsAboutToCloseMessage As StringProperty

                ''' <summary>
                ''' The default message paired with this title has the single amount placeholder
                ''' described at the constructor.
                ''' </summary>
                <Ordinal(22)>
                <ID("{0DE49F95-BBB0-4763-8976-3932E694BDEB}")>
                <Caption("Payment Amount Title")>
                <Access(AccessLevel.Customized)>
                Public Property PaymentAmountTitle As StringProperty

                ''' <summary>
                ''' This is the last property, with Ordinal 23. Its default, set in the constructor,
                ''' is the payment amount message that expects one argument.
                ''' </summary>
                <Ordinal(23)>
                <ID("{25615865-95B4-49BC-A2CD-A0F8D1B9AB94}")>
                <Caption("Payment Amount Message")>
                <Access(AccessLevel.Customized)>
                Public Property PaymentAmountMessage As StringProperty

            End Class

        End Class
    End Class
End Namespace
