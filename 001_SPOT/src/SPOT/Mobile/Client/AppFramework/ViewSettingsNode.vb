' Holds the default wording of form validation messages as a settings node nested inside
' AppSettings, ViewSettingsNode and ViewSettingsGeneralNode, where every level inherits
' MetaStoreContainer. The constructor seeds one StringProperty per message with English text, so a
' freshly built node never exposes a message left at Nothing. Each property also carries four
' attributes: an ordinal, a GUID identifier, a caption and an anonymous access level. The class
' has no logic of its own. Callers read or replace the StringProperty objects through the public
' auto-property setters, and the rules quoted in the texts, such as password or PIN lengths, are
' not checked anywhere in this class.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsGeneralNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsGeneralValidationErrorNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Runs once per instance and gives every message property declared in this class a
                ''' fresh StringProperty. Without these assignments each auto-property would stay
                ''' Nothing, and any reader dereferencing it would fail. Each call passes the
                ''' message text first and always Nothing and False for the other two arguments.
                ''' Later assignments through the public setters replace these defaults for that
                ''' instance only, because each new node builds its own objects.
                ''' </summary>
                Public Sub New()
                    ' Name messages use the pattern "<Field> is required". That pattern repeats
                    ' for the other Required entries below, so the wording of a new entry can
                    ' follow it.
                    FirstNameRequiredError = New StringProperty("First Name is required", Nothing, False)
                    LastNameRequiredError = New StringProperty("Last Name is required", Nothing, False)
                    ' Email has a pair of messages: the Required text for an empty value and the
                    ' Invalid text for a value that is present but rejected. Which one is shown
                    ' depends on the caller, not on this class.
                    EmailRequiredError = New StringProperty("Email is required", Nothing, False)
                    EmailInvalidError = New StringProperty("Email is invalid", Nothing, False)
                    PasswordRequiredError = New StringProperty("Password is required", Nothing, False)
                    ' The range 6 to 20 characters exists only inside this text. If a password
                    ' length limit changes elsewhere, this default must be edited by hand to keep
                    ' the message truthful.
                    PasswordLengthError = New StringProperty("Password must be at least 6 characters, no more than 20 characters", Nothing, False)
                    ' The uppercase, lowercase and numeric messages are separate properties. A
                    ' caller can therefore report each missing character class on its own, for
                    ' example "abcdef" would match both the uppercase and the numeric message.
                    PasswordUppercaseError = New StringProperty("Password must include at least one upper case letter", Nothing, False)
                    PasswordLowercaseError = New StringProperty("Password must include at least one lower case letter", Nothing, False)
                    PasswordNumericError = New StringProperty("Password must include at least one numeric digit", Nothing, False)
                    ConfirmPasswordRequiredError = New StringProperty("Confirm Password is required", Nothing, False)
                    ' ConfirmPasswordInvalidError is the text for a confirmation that does not
                    ' pass; this class does not compare the two passwords itself.
                    ConfirmPasswordInvalidError = New StringProperty("Confirm Password is invalid", Nothing, False)
                    PhoneRequiredError = New StringProperty("Phone is required", Nothing, False)
                    PhoneInvalidError = New StringProperty("Phone is invalid", Nothing, False)
                    ' This is the only message here tied to a service choice rather than a typed
                    ' field.
                    CleaningServiceTypeRequiredError = New StringProperty("Cleaning service type is required", Nothing, False)
                    PrimaryAddressRequiredError = New StringProperty("Primary Address is required", Nothing, False)
                    PrimaryAddressInvalidError = New StringProperty("Primary Address is invalid", Nothing, False)
                    DeliveryAddressRequiredError = New StringProperty("Delivery Address is required", Nothing, False)
                    DeliveryAddressInvalidError = New StringProperty("Delivery Address is invalid", Nothing, False)
                    LockerPinRequiredError = New StringProperty("Locker PIN is required", Nothing, False)
                    ' "4 digits" is again a rule written only into the text. A PIN such as "123"
                    ' or "12a4" would fit this message, but nothing here performs the test.
                    LockerPinInvalidError = New StringProperty("Locker PIN must be 4 digits", Nothing, False)
                    LockerNumberRequiredError = New StringProperty("Locker Number is required", Nothing, False)
                    LockerNumberInvalidError = New StringProperty("Locker Number is invalid", Nothing, False)
                    LockerBankRequiredError = New StringProperty("Locker Bank is required", Nothing, False)
                    LockerBankInvalidError = New StringProperty("Locker Bank is invalid", Nothing, False)
                    ' CreditCardRequiredError is separate from CardNumberRequiredError below, so a
                    ' missing card as a whole and a missing number within a card can be reported
                    ' with different texts.
                    CreditCardRequiredError = New StringProperty("Credit Card is required", Nothing, False)
                    CardNumberRequiredError = New StringProperty("Card Number is required", Nothing, False)
                    CardNumberInvalidError = New StringProperty("Card Number is invalid", Nothing, False)
                    CardExpirationRequiredError = New StringProperty("Card Expiration is required", Nothing, False)
                    CardExpirationInvalidError = New StringProperty("Card Expiration is invalid", Nothing, False)
                    Address1RequiredError = New StringProperty("Address Line 1 is required", Nothing, False)
                    Address2RequiredError = New StringProperty("Address Line 2 is required", Nothing, False)
                    SuburbRequiredError = New StringProperty("Suburb is required", Nothing, False)
                    CityRequiredError = New StringProperty("City is required", Nothing, False)
                    StateRequiredError = New StringProperty("State is required", Nothing, False)
                    StateInvalidError = New StringProperty("State is invalid", Nothing, False)
                    ZipRequiredError = New StringProperty("ZIP Code is required", Nothing, False)
                    GuidRequiredError = New StringProperty("Guid is required", Nothing, False)
                    GiftCardNumberRequiredError = New StringProperty("Gift Card Number is required", Nothing, False)
                    GiftCardNumberInvalidError = New StringProperty("Gift Card Number is invalid", Nothing, False)
                    ' The 6 to 30 digit bound for gift card numbers is held only in this string.
                    ' Both ends are inclusive as worded, so 6 and 30 digits fit the stated range
                    ' and 5 or 31 do not.
                    GiftCardNumberLengthError = New StringProperty("Gift Card Number length should be from 6 to 30 digits", Nothing, False)
                    ConfirmationCodeRequiredError = New StringProperty("Confirmation Code is required", Nothing, False)
                    ConfirmationCodeInvalidError = New StringProperty("Confirmation Code is invalid", Nothing, False)
                    HomeStoreRequiredError = New StringProperty("Home store is required", Nothing, False)
                    DateRangeRequiredError = New StringProperty("Date range is required", Nothing, False)
                    ' The last default assigned. Any property added to the class needs a matching
                    ' line in this constructor, or it stays Nothing on every new instance.
                    PromoCodeRequiredError = New StringProperty("Promo code is required", Nothing, False)
                End Sub

                ''' <summary>
                ''' Every property in this class uses the same four attributes: OrdinalAttribute
                ''' with a number, IDAttribute with a GUID string that differs for each property
                ''' here, CaptionAttribute with a readable name, and AccessAttribute set to
                ''' AccessLevel.Anonymous. Ordinals increase in declaration order, starting at 1
                ''' here.
                ''' </summary>
                <OrdinalAttribute(1)>
                <IDAttribute("{80808FD4-C5EE-4BFC-B550-434F965EAED0}")>
                <CaptionAttribute("First Name Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property FirstNameRequiredError As StringProperty

                ''' <summary>
                ''' Captions match the property names with spaces added, such as "Last Name Required
                ''' Error" for LastNameRequiredError.
                ''' </summary>
                <OrdinalAttribute(2)>
                <IDAttribute("{BF262D45-046D-4637-B115-6553564A19E2}")>
                <CaptionAttribute("Last Name Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property LastNameRequiredError As StringProperty

                <OrdinalAttribute(3)>
                <IDAttribute("{E6B5349A-E74D-4F0D-9731-84587DB7675B}")>
                <CaptionAttribute("Email Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property EmailRequiredError As StringProperty

                ''' <summary>
                ''' The Invalid entry directly follows its Required entry in ordinal order, 3 then
                ''' 4, and the same pairing repeats for phone, addresses, lockers and card fields.
                ''' </summary>
                <OrdinalAttribute(4)>
                <IDAttribute("{3B385744-EA06-4DCB-BEF5-F43E9915CB42}")>
                <CaptionAttribute("Email Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property EmailInvalidError As StringProperty

                <OrdinalAttribute(5)>
                <IDAttribute("{3B630C05-1E82-433D-9D8B-1A94041B026D}")>
                <CaptionAttribute("Password Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PasswordRequiredError As StringProperty

                ''' <summary>
                ''' The caption says only "Password Length Error". The numeric bounds appear in the
                ''' constructor default, not in any attribute.
                ''' </summary>
                <OrdinalAttribute(6)>
                <IDAttribute("{670BB746-37CE-436A-AFC9-505134DB19A1}")>
                <CaptionAttribute("Password Length Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PasswordLengthError As StringProperty

                <OrdinalAttribute(7)>
                <IDAttribute("{5478CCBA-597B-4529-BED6-31A4D19526AE}")>
                <CaptionAttribute("Password Uppercase Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PasswordUppercaseError As StringProperty

                <OrdinalAttribute(8)>
                <IDAttribute("{4332A431-6418-4CF2-9568-DBDC1CE4D849}")>
                <CaptionAttribute("Password Lowercase Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PasswordLowercaseError As StringProperty

                <OrdinalAttribute(9)>
                <IDAttribute("{5F9D5397-59C6-4869-ABBB-22722918B111}")>
                <CaptionAttribute("Password Numeric Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PasswordNumericError As StringProperty

                ''' <summary>
                ''' Ordinals 10 and 11 hold the confirm password pair, directly after the three
                ''' character-class messages at 7, 8 and 9.
                ''' </summary>
                <OrdinalAttribute(10)>
                <IDAttribute("{C9160941-EEC6-4F19-974B-D70EBE31116E}")>
                <CaptionAttribute("Confirm Password Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property ConfirmPasswordRequiredError As StringProperty

                <OrdinalAttribute(11)>
                <IDAttribute("{0756754B-78E2-48E4-8376-502280F4B12B}")>
                <CaptionAttribute("Confirm Password Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property ConfirmPasswordInvalidError As StringProperty

                <OrdinalAttribute(12)>
                <IDAttribute("{9C3DEC02-6E54-447B-A7B2-66FB11FF345C}")>
                <CaptionAttribute("Phone Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PhoneRequiredError As StringProperty

                <OrdinalAttribute(13)>
                <IDAttribute("{DDDD8B1C-6E10-49B5-B441-CD22BEE157A2}")>
                <CaptionAttribute("Phone Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PhoneInvalidError As StringProperty

                ''' <summary>
                ''' Ordinal 14 stands alone with no Invalid counterpart in this class.
                ''' </summary>
                <OrdinalAttribute(14)>
                <IDAttribute("{12EFE4CC-C20D-4A1A-A7C5-0FADF08A474D}")>
                <CaptionAttribute("Cleaning Service Type Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property CleaningServiceTypeRequiredError As StringProperty

                ''' <summary>
                ''' Primary and delivery addresses each have a Required and an Invalid message. They
                ''' take ordinals 15 to 18 in that order.
                ''' </summary>
                <OrdinalAttribute(15)>
                <IDAttribute("{3F1F54D9-45A8-4E65-B70E-9790F1AE907A}")>
                <CaptionAttribute("Primary Address Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PrimaryAddressRequiredError As StringProperty

                <OrdinalAttribute(16)>
                <IDAttribute("{128E924F-7E5B-4660-881A-7B8D566B2344}")>
                <CaptionAttribute("Primary Address Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property PrimaryAddressInvalidError As StringProperty

                <OrdinalAttribute(17)>
                <IDAttribute("{E2721540-450B-48DC-A4C1-3789AB2CE57B}")>
                <CaptionAttribute("Delivery Address Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property DeliveryAddressRequiredError As StringProperty

                <OrdinalAttribute(18)>
                <IDAttribute("{DE358CF9-8424-4973-961F-3B07E09C548F}")>
                <CaptionAttribute("Delivery Address Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property DeliveryAddressInvalidError As StringProperty

                <OrdinalAttribute(19)>
                <IDAttribute("{111FC0EA-B4E7-4FB6-8B98-9831F73F4007}")>
                <CaptionAttribute("Locker PIN Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property LockerPinRequiredError As StringProperty

                ''' <summary>
                ''' Ordinals 19 to 24 cover the three locker fields, PIN, number and bank, each as a
                ''' Required then Invalid pair.
                ''' </summary>
                <OrdinalAttribute(20)>
                <IDAttribute("{2155D619-051E-4DD8-B829-A11E9D37BF00}")>
                <CaptionAttribute("Locker PIN Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property LockerPinInvalidError As StringProperty

                <OrdinalAttribute(21)>
                <IDAttribute("{3D36BE3F-0706-4CCD-8CE3-237677DFC548}")>
                <CaptionAttribute("Locker Number Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property LockerNumberRequiredError As StringProperty

                <OrdinalAttribute(22)>
                <IDAttribute("{5655C009-9E98-4730-911E-4F3906EB5798}")>
                <CaptionAttribute("Locker Number Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property LockerNumberInvalidError As StringProperty

                <OrdinalAttribute(23)>
                <IDAttribute("{405D3D10-DCA5-49BE-9C9D-2A4B3DF7CAE3}")>
                <CaptionAttribute("Locker Bank Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property LockerBankRequiredError As StringProperty

                <OrdinalAttribute(24)>
                <IDAttribute("{9B17B7B0-948B-4223-A3A6-FBDB18140C54}")>
                <CaptionAttribute("Locker Bank Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property LockerBankInvalidError As StringProperty

                ''' <summary>
                ''' The caption here is written "CreditCard" without a space, while the default
                ''' message text reads "Credit Card".
                ''' </summary>
                <OrdinalAttribute(25)>
                <IDAttribute("{33AD80EB-8880-469B-8E3B-48F54A559545}")>
                <CaptionAttribute("CreditCard Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property CreditCardRequiredError As StringProperty

                <OrdinalAttribute(26)>
                <IDAttribute("{A563B55D-EB9E-4427-94DF-C932B574DBB7}")>
                <CaptionAttribute("Card Number Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property CardNumberRequiredError As StringProperty

                <OrdinalAttribute(27)>
                <IDAttribute("{54D1625E-DDDA-47E9-A2A0-1E52A3646CEF}")>
                <CaptionAttribute("Card Number Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property CardNumberInvalidError As StringProperty

                ''' <summary>
                ''' The card expiration pair takes ordinals 28 and 29; like the others, they only
                ''' hold text and perform no date check.
                ''' </summary>
                <OrdinalAttribute(28)>
                <IDAttribute("{127D56A9-34E2-4FF0-BF9F-E144EC2F90E2}")>
                <CaptionAttribute("Card Expiration Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property CardExpirationRequiredError As StringProperty

                <OrdinalAttribute(29)>
                <IDAttribute("{CB83B759-ED36-46B4-A37E-C35045EE3485}")>
                <CaptionAttribute("Card Expiration Invalid Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property CardExpirationInvalidError As StringProperty

                ''' <summary>
                ''' Ordinals 30 and 31 cover the two address lines, and both are Required messages
                ''' only.
                ''' </summary>
                <OrdinalAttribute(30)>
                <IDAttribute("{6065C5BB-5AC1-4BE8-88B9-B835575D025C}")>
                <CaptionAttribute("Address1 Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property Address1RequiredError As StringProperty

                <OrdinalAttribute(31)>
                <IDAttribute("{79C4EF99-A102-4819-B703-ECA265083A10}")>
                <CaptionAttribute("Address2 Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property Address2RequiredError As StringProperty

                ''' <summary>
                ''' The ordinal value here is 33, following 31 on the previous property. No property
                ''' in this class uses 32.
                ''' </summary>
                <OrdinalAttribute(33)>
                <IDAttribute("{4716A462-FD30-4053-B993-848F90EE13EA}")>
                <CaptionAttribute("Suburb Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property SuburbRequiredError As StringProperty

                ''' <summary>
                ''' City at ordinal 34 is the last property declared in this class. Its default text
                ''' "City is required" is set in the constructor like every other entry.
                ''' </summary>
                <OrdinalAttribute(34)>
                <IDAttribute("{0615A3E9-4DD6-4083-BFC1-6A2EAA6D568C}")>
                <CaptionAttribute("City Required Error")>
                <AccessAttribute(AccessLevel.Anonymous)>
                Public Property CityRequiredError As StringProperty

            End Class

        End Class

    End Class


End Class
End Namespace
