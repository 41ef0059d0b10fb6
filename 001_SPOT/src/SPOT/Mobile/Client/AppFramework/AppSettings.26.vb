' Defines settings metadata for two nested nodes inside AppSettings' view settings: a route-pickup
' node and a signup node. Each node is a MetaStoreContainer whose public properties are typed
' setting wrappers for strings, booleans, fonts, images, integers and multi-line strings. Each
' declared property is tagged with an ordinal, a GUID identifier, a display caption and an access
' level, so the settings are described by metadata rather than by code. The signup node's
' constructor fills every setting it touches with a default value, so a new node already holds
' usable text, image paths, flags and integer identifiers. The route-pickup members shown are
' declarations only.
Imports SPOT.AppFramework
Imports SMM = SPOT.AppFramework.ModelMapping

Imports OSTypeInfo = SPOT.AppFramework.Support.IO.OperatingSystem

Namespace SPOT.Mobile.Client.AppFramework

    Partial Public Class AppSettings
        Inherits SPOT.AppFramework.MetaStoreContainer


#Region " ViewSettings "

        Partial Class ViewSettingsNode
            Inherits SPOT.AppFramework.MetaStoreContainer

#Region " Route Pickup "

            Partial Class ViewSettingsRoutePickupNode
                Inherits SPOT.AppFramework.MetaStoreContainer

                ''' <summary>
                ''' Route-pickup ordinals run consecutively from 68 to 78 in declaration order, and
                ''' every one of them is marked Anonymous access.
                ''' </summary>
                <OrdinalAttribute(68), IDAttribute("{70F42C12-18EB-4AD0-B8DD-66248E2CC258}"), CaptionAttribute("Add To Calendar Title"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property AddToCalendarTitle As StringProperty

                ''' <summary>
                ''' This title string is a separate setting from the add-to-calendar title above, so
                ''' the two texts can differ.
                ''' </summary>
                <OrdinalAttribute(69), IDAttribute("{AC87CAA8-2AB3-4C92-BE00-DD60409B97BE}"), CaptionAttribute("Calendar Event Title"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property CalendarEventTitle As StringProperty

                ''' <summary>
                ''' The flag and the cleaning instructions title are independent settings, so the
                ''' title can hold text while the flag is False.
                ''' </summary>
                <OrdinalAttribute(70), IDAttribute("{93ED54D7-3862-437C-8895-4A6C1B565B26}"), CaptionAttribute("Show Cleaning Instructions"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property ShowCleaningInstructions As BooleanProperty

                <OrdinalAttribute(71), IDAttribute("{6D824C5E-EA52-440A-B707-9D4B437463D4}"), CaptionAttribute("Cleaning Instructions Title"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property CleaningInstructionsTitle As StringProperty

                <OrdinalAttribute(72), IDAttribute("{CAE4A3D7-2B7F-4B28-B395-5998C97A07D4}"), CaptionAttribute("Auto-Schedule Delivery"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property AutoScheduleDelivery As BooleanProperty

                ''' <summary>
                ''' The standby prompt settings form a group of six at ordinals 73 to 78. The group
                ''' has one BooleanProperty flag, then a caption, a body text and three button
                ''' labels for Yes, No and Cancel.
                ''' </summary>
                <OrdinalAttribute(73), IDAttribute("{999A2CE6-2EC8-408D-8ADE-41286344C14F}"), CaptionAttribute("Prompt For Standby"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property PromptForStandby As BooleanProperty

                <OrdinalAttribute(74), IDAttribute("{D2F3C7AF-BECF-4BFF-B4FF-3B2BC54B79EB}"), CaptionAttribute("Prompt For Standby Caption"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property PromptForStandbyCaption As StringProperty

                <OrdinalAttribute(75), IDAttribute("{AD36C214-D931-4903-8628-F4753CE464BC}"), CaptionAttribute("Prompt For Standby Text"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property PromptForStandbyText As StringProperty

                <OrdinalAttribute(76), IDAttribute("{9C6D7361-2B98-43EB-AD39-4E760232948C}"), CaptionAttribute("Prompt For Standby - Yes Button Text"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property PromptForStandbyYesButtonText As StringProperty

                <OrdinalAttribute(77), IDAttribute("{1E4BC249-0FB3-4812-BA71-D8FE21E0182E}"), CaptionAttribute("Prompt For Standby - No Button Text"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property PromptForStandbyNoButtonText As StringProperty

                <OrdinalAttribute(78), IDAttribute("{84B1004C-F17B-4C03-A50E-8E96B397188F}"), CaptionAttribute("Prompt For Standby - Cancel Button Text"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property PromptForStandbyCancelButtonText As StringProperty

            End Class

#End Region

#Region " Signup "

            Partial Class ViewSettingsSignupNode
                Inherits SPOT.AppFramework.MetaStoreContainer

                ''' <summary>
                ''' Signup ordinals start again at 1, separate from the route-pickup node's 68 to
                ''' 78.
                ''' </summary>
                <OrdinalAttribute(1), IDAttribute("{3BBED71D-EAB5-4B5C-AB3C-137AEAF8B66A}"), CaptionAttribute("View Title"), AccessAttribute(AccessLevel.Anonymous)>
                Public Property ViewTitle As StringProperty

                ''' <summary>
                ''' This is the one setting declared in this block with Administrator access rather
                ''' than Anonymous.
                ''' </summary>
                <OrdinalAttribute(2), IDAttribute("{0DF83CD4-D398-4D5D-9EE5-9359269F3292}"), CaptionAttribute("View Title Font"), AccessAttribute(AccessLevel.Administrator)>
                Public Property ViewTitleFont As FontProperty

                ''' <summary>
                ''' The constructor gives each assigned setting a new wrapper instance, so none of
                ''' them is Nothing after construction. The separator comments group the service
                ''' options first and then the address step texts. The list ends with terms,
                ''' completion, password, field-visibility and integer identifier settings.
                ''' </summary>
                Public Sub New()
                    ' Each default is passed to its wrapper's constructor as a single value. The
                    ' MultiLineStringProperty further down, built with no argument, is the only
                    ' exception.
                    Me.ViewTitle = New StringProperty("Welcome")
                    ' The title font default comes from DALTETECFonts.MainTitle rather than from a
                    ' literal value.
                    Me.ViewTitleFont = New FontProperty(DALTETECFonts.MainTitle)
                    ' The {0} is left unformatted in the stored text. Passing the text through
                    ' String.Format with the argument "X" would give "WELCOME, X". AlmostDoneTitle
                    ' keeps its placeholder the same way.
                    Me.WelcomeTitle = New StringProperty("WELCOME, {0}")
                    Me.ProvideInformationText = New StringProperty("Please provide us with your information")
                    ' String.Format runs first and replaces its own {0} and {1} with vbLf, and
                    ' only then is the literal "{0}" prepended. The stored text is therefore "{0},
                    ' how would you", LF, "like us to service", LF, "your cleaning needs?", with
                    ' one placeholder still open. If the "{0}" were written inside the format
                    ' string instead, it would be replaced by a line feed.
                    Me.SelectServiceText = New StringProperty("{0}" & String.Format(", how would you{0}like us to service{1}your cleaning needs?", vbLf, vbLf))
                    'Service Properties ------------------------------------------------------------------------------------------------------------------------------
                    Me.StoreServiceEnabled = New BooleanProperty(True)
                    ' The store, route and locker services each get the same four settings: an
                    ' enabled flag, a caption, an icon path and a credit-card requirement. Icon
                    ' values are relative paths with a backslash separator, such as
                    ' Signup\OurStores.
                    Me.StoreServiceCaption = New StringProperty("Our Stores")
                    Me.StoreServiceIcon = New ImageProperty("Signup\OurStores")
                    Me.StoreServiceRequireCreditCard = New BooleanProperty(False)
                    Me.RouteServiceEnabled = New BooleanProperty(True)
                    Me.RouteServiceCaption = New StringProperty("Pickup & Delivery")
                    Me.RouteServiceIcon = New ImageProperty("Signup\Delivery")
                    ' The store service defaults to not requiring a credit card, while the route
                    ' and locker services default to requiring one.
                    Me.RouteServiceRequireCreditCard = New BooleanProperty(True)
                    ' Only the route service also carries an address requirement and the Scheduled
                    ' and On-Demand labels.
                    Me.RouteServiceRequireAddress = New BooleanProperty(True)
                    Me.RouteServiceScheduledText = New StringProperty("Scheduled")
                    Me.RouteServiceOnDemandText = New StringProperty("On-Demand")
                    Me.LockerServiceEnabled = New BooleanProperty(True)
                    Me.LockerServiceCaption = New StringProperty("Lockers")
                    Me.LockerServiceIcon = New ImageProperty("Signup\Lockers")
                    Me.LockerServiceRequireCreditCard = New BooleanProperty(True)
                    'Address Properties -------------------------------------------------------------------------------------------------------------------------------
                    Me.AlmostDoneTitle = New StringProperty("ALMOST DONE, {0}")
                    ' Here String.Format only inserts a line feed, which splits the text over two
                    ' display lines. The manual address title and the multi-stop confirm body use
                    ' the same pattern.
                    Me.SelectHomeStoreText = New StringProperty(String.Format("For your convenience please select{0}your home store", vbLf))
                    Me.AddressInformationText = New StringProperty("We need your address information")
                    Me.AdditionalInformationText = New StringProperty("We need your additional information")
                    Me.ConfirmRouteAddressMessageTitle = New StringProperty("Delivery Address")
                    Me.ConfirmRouteAddressMessageBody = New StringProperty("Use a previously added address as a delivery address?")
                    Me.ManualAddressTitle = New StringProperty(String.Format("Please manually enter{0}your complete address", vbLf))
                    Me.EnterAddressByComponents = New BooleanProperty(False)
                    Me.ValidateAddressButtonTitle = New StringProperty("Validate Address")
                    Me.ValidateRouteAddressButtonTitle = New StringProperty("Validate Delivery Address")
                    ' The _OK variant holds the alternate route-validation button label,
                    ' "Different Delivery Address", stored beside the normal "Validate Delivery
                    ' Address" label.
                    Me.ValidateRouteAddressButtonTitle_OK = New StringProperty("Different Delivery Address")
                    ' Three address failure cases each have their own title and body pair: not
                    ' found, outside the delivery area, and unable to assign an area. All three
                    ' titles default to "Sorry!" but can be reworded independently.
                    Me.AddressInvalidMessageTitle = New StringProperty("Sorry!")
                    Me.AddressInvalidMessageBody = New StringProperty("We can't seem to locate your address.")
                    Me.AddressOutsideDeliveryAreaMessageTitle = New StringProperty("Sorry!")
                    Me.AddressOutsideDeliveryAreaMessageBody = New StringProperty("Your address is outside our pickup and delivery area.")
                    Me.AddressUnableAssignDeliveryAreaTitle = New StringProperty("Sorry!")
                    Me.AddressUnableAssignDeliveryAreaBody = New StringProperty("We are unable to assign you to a pickup and delivery area at this time, but have noted your request. Thank you.")
                    Me.RouteAddressValidMessageTitle = New StringProperty("Congratulations!")
                    Me.RouteAddressValidMessageBody = New StringProperty("We pickup and deliver to your area! Please fill in some final details and you're all set.")
                    Me.MultiStopAddressConfirmMessageTitle = New StringProperty("Your address is a Multi-Stop")
                    Me.MultiStopAddressConfirmMessageBody = New StringProperty(String.Format("We pickup and deliver to your area!{0}Please confirm if it's one of the stops below:", vbLf))
                    Me.MultiStopAddressValidMessageTitle = New StringProperty("Congratulations!")
                    Me.MultiStopAddressValidMessageBody = New StringProperty("Please fill in some final details and you're all set.")
                    ' This uses the same ordering as SelectServiceText. The inner String.Format
                    ' turns its {0} into a line feed, while the prepended "{0}" stays a
                    ' placeholder, giving "{0}", LF, "PLEASE CONFIRM".
                    Me.ConfirmTitle = New StringProperty("{0}" & String.Format("{0}PLEASE CONFIRM", vbLf))
                    Me.CustomerAddressCaption = New StringProperty("Customer Address")
                    Me.PickupDeliveryAddressCaption = New StringProperty("Pickup/Delivery & Billing Address")
                    Me.CreditCardCaption = New StringProperty("Credit Card")
                    Me.TermsAndConditionsRequirement = New StringProperty("Acknowledge")
                    Me.TermsAndConditionsLinkText = New StringProperty("TERMS AND CONDITIONS")
                    Me.TermsAndConditionsTitle = New StringProperty("Terms and Conditions")
                    Me.TermsOfServiceCaption = New StringProperty("Terms of Service")
                    Me.TermsPrivacyPolicyCaption = New StringProperty("Privacy Policy")
                    Me.TermsHostGuaranteeCaption = New StringProperty("Host Guarantee Terms and Conditions")
                    Me.TermsOtherChargesText = New StringProperty("Other charges may apply to current pricing")
                    Me.TermsAgreementText = New StringProperty("I agree to the terms and conditions")
                    ' The terms checkbox uses two image settings, one for each state, pointing at
                    ' General\CheckboxOff and General\CheckboxOn.
                    Me.TermsAgreeButtonOff = New ImageProperty("General\CheckboxOff")
                    Me.TermsAgreeButtonOn = New ImageProperty("General\CheckboxOn")
                    ' The terms content has two settings: a link string with a default address,
                    ' and a multi-line body created on the next line with no initial argument.
                    Me.TermsAndConditionsContentLink = New StringProperty("http://www.pos-vendor.example/mobile3.0/terms/signuptermsandconditions.htm")
                    Me.TermsAndConditionsContentBody = New MultiLineStringProperty

                    Me.CompleteTitle = New StringProperty("Sign Up Complete")
                    Me.CompleteText = New StringProperty("Thank you for signing up!")
                    Me.PleaseLoginText = New StringProperty("Please login to start using your application.")
                    Me.PasswordSetupTitle = New StringProperty("Password Setup")
                    Me.PasswordSetupPrompt = New StringProperty("ENTER NEW PASSWORD")
                    Me.PasswordSetupHint = New StringProperty("Password")
                    Me.PasswordSetupConfirmHint = New StringProperty("Confirm Password")
                    Me.PasswordSetupCompleteTitle = New StringProperty("Congratulations!")
                    Me.PasswordSetupCompleteMessage = New StringProperty("Your password has been successfully changed. Please login to start using your application.")
                    ' Password confirmation defaults to not required, independently of the
                    ' password setup texts above.
                    Me.ConfirmPasswordRequired = New BooleanProperty(False)
                    ' The field-visibility flags have mixed defaults: the birthday and route
                    ' service fields are hidden, while the address 2 and building name fields are
                    ' shown.
                    Me.HideBirthdayField = New BooleanProperty(True)
                    Me.HideAddress2Field = New BooleanProperty(False)
                    Me.HideRouteServiceField = New BooleanProperty(True)
                    Me.HideBuildingNameField = New BooleanProperty(False)
                    ' The integer identifiers are IntegerProperty defaults written in hexadecimal.
                    ' The AlmostDoneLayoutID value stands apart from the consecutive run that
                    ' follows.
                    Me.AlmostDoneLayoutID = New IntegerProperty(&H7F0B0100)
                    ' From here each assignment takes the value one above the previous one, from
                    ' &H7F080400 to &H7F08041C, which is 29 values in all.
                    Me.AlmostDoneTitleLayoutID = New IntegerProperty(&H7F080400)
                    Me.AlmostDoneTitleID = New IntegerProperty(&H7F080401)
                    Me.AlmostDoneAdditionalInformationTextLabelID = New IntegerProperty(&H7F080402)
                    Me.AddressRouteValidationProgressBarLayoutID = New IntegerProperty(&H7F080403)
                    Me.AlmostDoneRLAddressContainerID = New IntegerProperty(&H7F080404)
                    Me.AlmostDoneAddressInputFieldID = New IntegerProperty(&H7F080405)
                    Me.AlmostDoneAddressInputFieldIconID = New IntegerProperty(&H7F080406)
                    ' AlmostDoneAddressInputMask sits inside the same consecutive run as the
                    ' ID-suffixed settings around it and is stored as an IntegerProperty.
                    Me.AlmostDoneAddressInputMask = New IntegerProperty(&H7F080407)
                    Me.AlmostDoneAddress2InputFieldID = New IntegerProperty(&H7F080408)
                    Me.AlmostDoneBuildingInputFileldID = New IntegerProperty(&H7F080409)
                    Me.AlmostDoneRouteValidationContainerID = New IntegerProperty(&H7F08040A)
                    Me.AlmostDoneRouteServiceInputFieldIconID = New IntegerProperty(&H7F08040B)
                    Me.AlmostDoneRouteServiceInputFieldHintID = New IntegerProperty(&H7F08040C)
                    Me.AlmostDoneRouteServiceInputFieldTextID = New IntegerProperty(&H7F08040D)
                    Me.AlmostDoneRouteValidationButtonID = New IntegerProperty(&H7F08040E)
                    Me.AlmostDoneBenefitsID = New IntegerProperty(&H7F08040F)
                    ' The notes field identifier, &H7F080410, falls between the benefits entry and
                    ' the locker entries in the run.
                    Me.AlmostDoneNotesInputFieldID = New IntegerProperty(&H7F080410)
                    Me.AlmostDoneLockerContainerID = New IntegerProperty(&H7F080411)
                    Me.AlmostDoneLockerFramePinContainerID = New IntegerProperty(&H7F080412)
                    Me.AlmostDoneLockerInputFieldID = New IntegerProperty(&H7F080413)
                    ' The four credit card identifiers, &H7F080414 to &H7F080417, are consecutive,
                    ' covering the number field, its icon, the camera menu and the expiration date
                    ' field. The billing zip field at &H7F080418 follows them.
                    Me.AlmostDoneCreditCardNumberInputFieldID = New IntegerProperty(&H7F080414)
                    Me.AlmostDoneCreditCardNumberInputFieldIconID = New IntegerProperty(&H7F080415)
                    Me.AlmostDoneCreditCardCameraIconMenuID = New IntegerProperty(&H7F080416)
                    Me.AlmostDonePaymentExpirationDateInputFieldID = New IntegerProperty(&H7F080417)
                    Me.AlmostDoneCreditCardBillingZipInputFieldID = New IntegerProperty(&H7F080418)
                    Me.AlmostDoneTextNotificationSwitchID = New IntegerProperty(&H7F080419)
                    Me.AlmostDoneTextNotificationSwitchTextViewID = New IntegerProperty(&H7F08041A)
                    Me.AlmostDoneTextNotificationSwitchIconID = New IntegerProperty(&H7F08041B)
                    ' This is the last value of the run, &H7F08041C, and nothing is assigned after
                    ' it in the constructor.
                    Me.AlmostDoneTextSwitchSeparatorID = New IntegerProperty(&H7F08041C)
                End Sub

            End Class

#End Region

        End Class

#End Region

    End Class

End Namespace
