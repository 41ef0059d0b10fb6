' Holds the configurable settings for the welcome screen as a MetaStoreContainer nested inside
' AppSettings and its ViewSettingsNode. The constructor fills each setting with a typed property
' object (string, font, color, boolean, integer or image) that carries its default value, so a new
' instance is populated before anything reads it. The property declarations add metadata
' attributes: a sequence number, a GUID identifier, a caption and an access level, with one image
' also tagged. Defaults cover the current and new customer prompts, the Facebook, email and phone
' sign-in options, and six rotating intro slides.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
    Partial Public Class AppSettings
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsNode
            Inherits MetaStoreContainer

            Partial Public Class ViewSettingsWelcomeNode
                Inherits MetaStoreContainer

                ''' <summary>
                ''' Every assignment builds a new property object rather than reusing one, so each
                ''' instance gets its own set. String defaults pass Nothing as the second argument,
                ''' while font, color and boolean defaults pass an empty string; the third argument
                ''' is False throughout.
                ''' </summary>
                Public Sub New()
                    Me.ViewTitle = New StringProperty("Welcome", Nothing, False)
                    Me.WelcomeTitleFont = New FontProperty(DALTETECFonts.MainTitle, "", False)
                    Me.WelcomeTitleFontBold = New FontProperty(DALTETECFonts.MainTitleBold, "", False)
                    Me.FeatureTitleFont = New FontProperty(DALTETECFonts.FeatureTitle, "", False)
                    Me.FeatureTitleFontBold = New FontProperty(DALTETECFonts.FeatureTitleBold, "", False)
                    Me.FeatureDescriptionFont = New FontProperty(DALTETECFonts.FeatureDescription, "", False)

                    ' The {{COMPANYNAME}} token is kept literally in this default and in the new
                    ' customer title below; nothing in this constructor replaces it.
                    Me.CurrentCustomerTitle = New StringProperty("I am a current customer at {{COMPANYNAME}}", Nothing, False)
                    ' Each Bold default in this constructor is a word or phrase that appears
                    ' verbatim, in the same case, inside its matching caption: CURRENT inside
                    ' CURRENT Customer, Sign Up inside New Customer Sign Up, DRYCLEANER inside
                    ' YOUR DRYCLEANER!. When editing a caption, change its Bold partner with it so
                    ' the pair still matches.
                    Me.CurrentCustomerButtonCaption = New StringProperty("CURRENT Customer", Nothing, False)
                    Me.CurrentCustomerButtonCaptionBold = New StringProperty("CURRENT", Nothing, False)

                    Me.NewCustomerTitle = New StringProperty("I am a new customer at {{COMPANYNAME}}", Nothing, False)
                    Me.NewCustomerButtonCaption = New StringProperty("NEW Customer", Nothing, False)
                    Me.NewCustomerButtonCaptionBold = New StringProperty("NEW", Nothing, False)

                    Me.FacebookLoginButtonCaption = New StringProperty("Connect with FACEBOOK", Nothing, False)
                    Me.FacebookLoginButtonCaptionBold = New StringProperty("FACEBOOK", Nothing, False)
                    ' These integers are cast straight to DALTETECColor with no named constant, unlike
                    ' the White used for the fore color.
                    Me.FacebookLoginButtonGradientColor1 = New ColorProperty(CType(&H62749C, DALTETECColor), "", False)
                    Me.FacebookLoginButtonGradientColor2 = New ColorProperty(CType(&H5F6680, DALTETECColor), "", False)
                    Me.FacebookLoginButtonForeColor = New ColorProperty(DALTETECColor.White, "", False)
                    ' The Facebook popups pair up by name, with ConnectionError, WeFoundYou and
                    ' LoginSuccessful each given a title and a message.
                    ' FacebookProfileConnectionErrorMessage gets only a message here, with no
                    ' matching title set.
                    Me.FacebookConnectionErrorPopupTitle = New StringProperty("The Strangest Thing Happened!", Nothing, False)
                    Me.FacebookConnectionErrorMessage = New StringProperty("Looks like we couldn't connect to Facebook! Make sure the device is online and try again, or sign up using your email address.", Nothing, False)
                    Me.FacebookProfileConnectionErrorMessage = New StringProperty("For some reason we couldn't connect to your Facebook profile. You can continue signing up, though!", Nothing, False)
                    Me.FacebookWeFoundYouPopupTitle = New StringProperty("We Found You!", Nothing, False)
                    Me.FacebookWeFoundYouMessage = New StringProperty("Your Facebook profile is already associated to your account. Enjoy!", Nothing, False)
                    Me.FacebookLoginSuccessfulPopupTitle = New StringProperty("Facebook Login Successful!", Nothing, False)
                    Me.FacebookLoginSuccessfulMessage = New StringProperty("Thank you. Please supply a few more details and you're all set!", Nothing, False)

                    Me.EmailLoginButtonCaption = New StringProperty("Login with EMAIL", Nothing, False)
                    Me.EmailLoginButtonCaptionBold = New StringProperty("EMAIL", Nothing, False)
                    Me.EmailSignupLinkText = New StringProperty("New Customer Sign Up", Nothing, False)
                    Me.EmailSignupLinkTextBold = New StringProperty("Sign Up", Nothing, False)
                    Me.EmailSignupPopupTitle = New StringProperty("Sign Up", Nothing, False)
                    ' String.Format puts vbLf, a bare line feed, at {0}, so the message breaks
                    ' onto a second line right after "interest.". The phone number stays as the
                    ' literal X pattern in the default.
                    Me.EmailSignupMessage = New StringProperty(
                        String.Format("Thank you for your interest.{0}To sign up for our services, please contact the store at (XXX)-XXX-XXXX. We look forward to hearing from you!", vbLf), Nothing, False)

                    ' Phone sign-in starts visible because its Hidden flag defaults to False.
                    ' Local authentication further down is the opposite and starts with its Hidden
                    ' flag True.
                    Me.PhoneSigninButtonHidden = New BooleanProperty(False, "", False)
                    Me.PhoneSigninButtonCaption = New StringProperty("Sign in with PHONE", Nothing, False)
                    Me.PhoneSigninButtonCaptionBold = New StringProperty("PHONE", Nothing, False)

                    Me.HomeStoreChangeLinkText = New StringProperty("Choose Home Store", Nothing, False)
                    Me.HomeStoreChangeLinkTextBold = New StringProperty("Home Store", Nothing, False)

                    Me.WelcomeMessage1 = New StringProperty("Welcome To", Nothing, False)
                    Me.WelcomeMessage2 = New StringProperty("YOUR DRYCLEANER!", Nothing, False)

                    ' Rotating captions and images
                    Me.RotationImageCount = New IntegerProperty(6)
                    ' RotationImageCount is 6, matching the six numbered groups of image, caption
                    ' and bold defaults below. IntegerProperty is the only property in this
                    ' constructor built from a single argument.
                    Me.ApplyTintToRotationImages = New BooleanProperty(False, "", False)

                    ' Image defaults are relative paths under Intro with backslash separators, and
                    ' both numeric arguments are zero. Slide 1 gets no Subtext default, while
                    ' slides 2 to 6 each get one.
                    Me.Rotation1Image = New ImageProperty("Intro\YourDryCleaner", 0, 0)
                    Me.Rotation1Caption = New StringProperty("YOUR DRYCLEANER!", Nothing, False)
                    Me.Rotation1CaptionBold = New StringProperty("DRYCLEANER", Nothing, False)
                    Me.Rotation2Image = New ImageProperty("Intro\Simple&Seamless", 0, 0)
                    Me.Rotation2Caption = New StringProperty("SIMPLE & SEAMLESS", Nothing, False)
                    Me.Rotation2CaptionBold = New StringProperty("SEAMLESS", Nothing, False)
                    ' The single {0} becomes a line feed, so this subtext splits into two lines
                    ' after "your".
                    Me.Rotation2Subtext = New StringProperty(String.Format("You have enough to do! Let us take the hassle out of your{0}dry cleaning & laundry chores.", vbLf), Nothing, False)
                    Me.Rotation3Image = New ImageProperty("Intro\SuperiorQuality", 0, 0)
                    Me.Rotation3Caption = New StringProperty("SUPERIOR QUALITY", Nothing, False)
                    Me.Rotation3CaptionBold = New StringProperty("QUALITY", Nothing, False)
                    Me.Rotation3Subtext = New StringProperty(String.Format("We use only the safest and highest{0}quality cleaning methods!", vbLf), Nothing, False)
                    Me.Rotation4Image = New ImageProperty("Intro\Security&Comfort", 0, 0)
                    Me.Rotation4Caption = New StringProperty("SECURITY & COMFORT", Nothing, False)
                    Me.Rotation4CaptionBold = New StringProperty("COMFORT", Nothing, False)
                    Me.Rotation4Subtext = New StringProperty(String.Format("Enjoy easy automated billing{0}with a click of a button!", vbLf), Nothing, False)
                    Me.Rotation5Image = New ImageProperty("Intro\CustomerRewards", 0, 0)
                    Me.Rotation5Caption = New StringProperty("CUSTOMER REWARDS", Nothing, False)
                    Me.Rotation5CaptionBold = New StringProperty("REWARDS", Nothing, False)
                    Me.Rotation5Subtext = New StringProperty(String.Format("Sit back and watch your{0}rewards grow!", vbLf), Nothing, False)
                    Me.Rotation6Image = New ImageProperty("Intro\JoinToday", 0, 0)
                    Me.Rotation6Caption = New StringProperty("JOIN TODAY", Nothing, False)
                    Me.Rotation6CaptionBold = New StringProperty("TODAY", Nothing, False)
                    ' Both placeholders receive vbLf, so this subtext breaks into three lines,
                    ' after "convenient" and after "any".
                    Me.Rotation6Subtext = New StringProperty(String.Format("Set up your account using our convenient{0}pickup & delivery service or drop off at any{1}of our convenient locations.", vbLf, vbLf), Nothing, False)

                    ' Besides starting hidden, local authentication has its auto-start flag set to
                    ' False, so both of its settings default to off.
                    Me.LocalAuthenticationButtonHidden = New BooleanProperty(True, "", False)
                    Me.LocalAuthenticationAutoStartup = New BooleanProperty(False, "", False)
                End Sub

                ''' <summary>
                ''' Ordinal values run from 1 to 15 in declaration order. Each property also carries
                ''' a distinct GUID in its ID attribute and a readable Caption. ViewTitle defaults
                ''' to "Welcome".
                ''' </summary>
                <Ordinal(1), ID("{BB97A60F-6C74-4AEE-9211-FAFC05559206}"), Caption("View Title"), Access(AccessLevel.User)> _
                Public Property ViewTitle As StringProperty

                ''' <summary>
                ''' BackgroundImage is the only property here with a Tag attribute ("DPI"). It is
                ''' also the only one the constructor above leaves unassigned, so it has no default
                ''' value from this class.
                ''' </summary>
                <Ordinal(2), ID("{C546E6C1-9399-4E52-9B9E-45B9A9D12072}"), Caption("Background Image"), Access(AccessLevel.User), Tag("DPI")> _
                Public Property BackgroundImage As ImageProperty

                ''' <summary>
                ''' All five font settings are marked AccessLevel.Developer, while the view title,
                ''' background image and customer titles and captions around them are
                ''' AccessLevel.User.
                ''' </summary>
                <Ordinal(3), ID("{2C795CD7-F358-4A15-B20C-6564A5D6FE7E}"), Caption("Welcome Title Font"), Access(AccessLevel.Developer)> _
                Public Property WelcomeTitleFont As FontProperty

                <Ordinal(4), ID("{59E518B2-0B51-444D-B9E9-CA7FD323D6B5}"), Caption("Welcome Title Font Bold"), Access(AccessLevel.Developer)> _
                Public Property WelcomeTitleFontBold As FontProperty

                <Ordinal(5), ID("{4B7161CE-1225-46C2-AC90-4BC4301A27A8}"), Caption("Feature Title Font"), Access(AccessLevel.Developer)> _
                Public Property FeatureTitleFont As FontProperty

                <Ordinal(6), ID("{32183FAD-22CD-45B9-A10C-DB17178299B0}"), Caption("Feature Title Font Bold"), Access(AccessLevel.Developer)> _
                Public Property FeatureTitleFontBold As FontProperty

                <Ordinal(7), ID("{D5DAA985-A338-4A17-96DA-844DDC436594}"), Caption("Feature Description Font"), Access(AccessLevel.Developer)> _
                Public Property FeatureDescriptionFont As FontProperty

                ''' <summary>
                ''' Both this title and NewCustomerTitle embed the same {{COMPANYNAME}} token in
                ''' their defaults.
                ''' </summary>
                <Ordinal(8), ID("{6E7E6B23-24BD-4191-AC43-797B3A21C59B}"), Caption("Current Customer Title"), Access(AccessLevel.User)> _
                Public Property CurrentCustomerTitle As StringProperty

                <Ordinal(9), ID("{2A8F9121-30E4-412E-A9A8-BF1C8CDC7755}"), Caption("Current Customer Button Caption"), Access(AccessLevel.User)> _
                Public Property CurrentCustomerButtonCaption As StringProperty

                ''' <summary>
                ''' The default "CURRENT" must still be found inside CurrentCustomerButtonCaption
                ''' for the pairing described in the constructor to hold.
                ''' </summary>
                <Ordinal(10), ID("{6EFE76D7-FBAC-4595-82B2-362E62115310}"), Caption("Current Customer Button Caption Bold"), Access(AccessLevel.User)> _
                Public Property CurrentCustomerButtonCaptionBold As StringProperty

                <Ordinal(11), ID("{C742E1F9-335D-4276-B254-D62063C8B34C}"), Caption("New Customer Title"), Access(AccessLevel.User)> _
                Public Property NewCustomerTitle As StringProperty

                <Ordinal(12), ID("{11EE0474-FEA7-40B4-B2E5-573A523DEB47}"), Caption("New Customer Button Caption"), Access(AccessLevel.User)> _
                Public Property NewCustomerButtonCaption As StringProperty

                ''' <summary>
                ''' The default "NEW" sits at the start of NewCustomerButtonCaption, the same layout
                ''' as the current customer pair.
                ''' </summary>
                <Ordinal(13), ID("{469096DE-7C01-4D8F-A488-9073FB441D37}"), Caption("New Customer Button Caption Bold"), Access(AccessLevel.User)> _
                Public Property NewCustomerButtonCaptionBold As StringProperty

                ''' <summary>
                ''' The Facebook caption pair goes back to AccessLevel.Developer, unlike the
                ''' User-level customer captions just before it, and ends the ordinal sequence at
                ''' 15.
                ''' </summary>
                <Ordinal(14), ID("{9AD54D87-907E-461F-ACCB-DEB1E605435D}"), Caption("Facebook Login Button Caption"), Access(AccessLevel.Developer)> _
                Public Property FacebookLoginButtonCaption As StringProperty

                <Ordinal(15), ID("{1523E19E-1121-4FDC-8B08-2B8FA0E6FB6E}"), Caption("Facebook Login Button Caption Bold"), Access(AccessLevel.Developer)> _
                Public Property FacebookLoginButtonCaptionBold As StringProperty
            End Class

        End Class

    End Class
End Namespace
