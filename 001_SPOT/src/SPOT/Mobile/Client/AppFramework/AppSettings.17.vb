' Declares typed, attribute-annotated settings for the nodes named for locker drop-off and login,
' both nested inside AppSettings.ViewSettingsNode. Each property wraps its value in
' StringProperty, BooleanProperty, ColorProperty or ImageProperty and is tagged with an Ordinal, a
' GUID ID, a Caption and an Access level. Every class here is Partial and inherits
' MetaStoreContainer, so these members are merged with any other members the same classes declare.
' Locker drop-off entries get no initializer and start as Nothing. Login entries get their
' defaults either from inline initializers or from the login node's constructor, which runs after
' those initializers.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Class ViewSettingsLockerDropOffNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' With no initializer, this property is Nothing until something assigns it, so readers
            ''' must allow for that. Ordinal 94 starts a run that rises by one per property through
            ''' 101 at the end of this node.
            ''' </summary>
            <Ordinal(94)>
            <ID("{3C6F1779-2BF5-4B71-9E66-F84EAC1D73E8}")>
            <Caption("Scan Failed Foreground Color")>
            <Access(AccessLevel.Public)>
            Public Property ScanFailedForegroundColor As ColorProperty

            ''' <summary>
            ''' This is paired with the foreground color above as a second ColorProperty, and like
            ''' it has no default value here.
            ''' </summary>
            <Ordinal(95)>
            <ID("{7A3B65E5-21E7-4817-962A-50956451CB47}")>
            <Caption("Scan Failed Background Color")>
            <Access(AccessLevel.Public)>
            Public Property ScanFailedBackgroundColor As ColorProperty

            ''' <summary>
            ''' Unlike the login node's messages, this StringProperty is given no default text, so
            ''' it stays Nothing until some code assigns it.
            ''' </summary>
            <Ordinal(96)>
            <ID("{103B4E74-BB4B-4AE6-BA1B-4593A0956182}")>
            <Caption("Scan Failed Message")>
            <Access(AccessLevel.Public)>
            Public Property ScanFailedMessage As StringProperty

            ''' <summary>
            ''' This is one of two properties in this file tagged "DPI", and both are ImageProperty.
            ''' Tag sits between Caption and Access, but the order of attributes on a member has no
            ''' meaning to the compiler.
            ''' </summary>
            <Ordinal(97)>
            <ID("{A224221C-0887-425A-BCF8-25EC5C0CB4C4}")>
            <Caption("Scan Torch Icon")>
            <Tag("DPI")>
            <Access(AccessLevel.Public)>
            Public Property ScanTorchIcon As ImageProperty

            ''' <summary>
            ''' The three search-related titles take consecutive ordinals 98 to 100 and, like the
            ''' rest of this node, have no default text.
            ''' </summary>
            <Ordinal(98)>
            <ID("{251F2D0C-9D26-4FB7-B4BA-0565449B9AAC}")>
            <Caption("Search Options Title")>
            <Access(AccessLevel.Public)>
            Public Property SearchOptionsTitle As StringProperty

            ''' <summary>
            ''' Ordinal 99 sits between the options title and the name title. This ID GUID differs
            ''' from every other ID in this file.
            ''' </summary>
            <Ordinal(99)>
            <ID("{6EF9F440-A911-4BEE-B97E-A3760576E152}")>
            <Caption("Search By Address Title")>
            <Access(AccessLevel.Public)>
            Public Property SearchByAddressTitle As StringProperty

            ''' <summary>
            ''' This property carries no Tag, because only the ImageProperty entries in this node
            ''' are tagged "DPI".
            ''' </summary>
            <Ordinal(100)>
            <ID("{2D0AADCD-A553-4DD3-9096-529261BF214F}")>
            <Caption("Search By Name Title")>
            <Access(AccessLevel.Public)>
            Public Property SearchByNameTitle As StringProperty

            ''' <summary>
            ''' This is the last entry of the node, at ordinal 101, and the second "DPI"-tagged
            ''' image, so both images in the node share that tag.
            ''' </summary>
            <Ordinal(101)>
            <ID("{256867C4-3F03-4B76-AC7D-7AEBD2A42C86}")>
            <Caption("Default Locker Bank Image")>
            <Tag("DPI")>
            <Access(AccessLevel.Public)>
            Public Property DefaultLockerBankImage As ImageProperty

        End Class

        Partial Class ViewSettingsLoginNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' Visual Basic runs the inline property initializers below after the base constructor
            ''' call and before the statements in this body, so these six assignments happen last
            ''' when the node is built. None of the six properties has an inline initializer in this
            ''' file, so their defaults come from this constructor, and this is the place to change
            ''' them.
            ''' </summary>
            Public Sub New()
                ' The default text is a fixed English sentence. Like every StringProperty built in
                ' this node, it passes Nothing and False as the second and third arguments.
                SendCodeSuccessMessage = New StringProperty("The confirmation code has been successfully sent to your mobile.", Nothing, False)
                ' This is a sentence-case default, matching the style of other title defaults in
                ' the node such as EnterPhoneNumberTitle.
                EnterConfirmationCodeTitle = New StringProperty("Enter code from SMS", Nothing, False)
                ' This upper-case default follows the other button captions in this node, such as
                ' LOGIN, LOGOUT and SEND CODE.
                SubmitButtonCaption = New StringProperty("SUBMIT", Nothing, False)
                ' BooleanProperty takes an empty string as its second argument, where
                ' StringProperty takes Nothing. The default value itself is False.
                LocalAuthenticationAutoStartup = New BooleanProperty(False, "", False)
                ' This defaults to False, while RememberMeRequired, the other Boolean given a
                ' default in this file, starts as True.
                AllowLoginWithoutEmail = New BooleanProperty(False, "", False)
                ' This is the longest default set in this constructor. It is a plain literal with
                ' no {0} slot, unlike ResetPasswordRequestSentMessage, so it needs no formatting
                ' argument.
                EnterEmailAddressTitle = New StringProperty("Please provide your email address to receive the latest news, important information, personal offers and rewards.", Nothing, False)
            End Sub

            '''<item>Login</item>
            <Ordinal(1)>
            <ID("{E644C565-3A30-4767-8CC0-985B6E000987}")>
            <Caption("View Title")>
            <Access(AccessLevel.Public)>
            Public Property ViewTitle As StringProperty = New StringProperty("Login", Nothing, False)

            '''<item>WELCOME BACK</item>
            <Ordinal(2)>
            <ID("{FC9AF980-6B6A-4C8F-AD61-95E2261C4B3C}")>
            <Caption("Welcome Caption")>
            <Access(AccessLevel.Public)>
            Public Property WelcomeCaption As StringProperty = New StringProperty("WELCOME BACK", Nothing, False)

            '''<item>WELCOME</item>
            <Ordinal(3)>
            <ID("{CAE03056-7AB7-4F1E-AD0A-C906996A4776}")>
            <Caption("Welcome Caption Bold")>
            <Access(AccessLevel.Public)>
            Public Property WelcomeCaptionBold As StringProperty = New StringProperty("WELCOME", Nothing, False)

            '''<item>LOGIN</item>
            <Ordinal(4)>
            <ID("{2064C4F3-1C83-4277-A9DE-A8FBD5E8C700}")>
            <Caption("Login Button Caption")>
            <Access(AccessLevel.Public)>
            Public Property LoginButtonCaption As StringProperty = New StringProperty("LOGIN", Nothing, False)

            '''<item>LOGOUT</item>
            <Ordinal(5)>
            <ID("{96BEF8B8-F6DC-44A9-B769-60BB57BA9EE8}")>
            <Caption("Logout Button Caption")>
            <Access(AccessLevel.Public)>
            Public Property LogoutButtonCaption As StringProperty = New StringProperty("LOGOUT", Nothing, False)

            '''<item>Email is invalid</item>
            <Ordinal(6)>
            <ID("{5B742CA1-D399-4967-8740-1458597D2E25}")>
            <Caption("Email Invalid Message")>
            <Access(AccessLevel.Public)>
            Public Property EmailInvalidMessage As StringProperty = New StringProperty("Email is invalid", Nothing, False)

            '''<item>Email is required</item>
            <Ordinal(7)>
            <ID("{D02ED332-64B8-412A-BCEE-F4D019B573B8}")>
            <Caption("Email Required Message")>
            <Access(AccessLevel.Public)>
            Public Property EmailRequiredMessage As StringProperty = New StringProperty("Email is required", Nothing, False)

            '''<item>Password is invalid</item>
            <Ordinal(8)>
            <ID("{322A44FC-DF99-4AD9-A31E-3A3E0884FD76}")>
            <Caption("Password Invalid Message")>
            <Access(AccessLevel.Public)>
            Public Property PasswordInvalidMessage As StringProperty = New StringProperty("Password is invalid", Nothing, False)

            '''<item>Password is required</item>
            <Ordinal(9)>
            <ID("{B9B9DA46-EAC8-4BA8-AF0C-A44611902931}")>
            <Caption("Password Required Message")>
            <Access(AccessLevel.Public)>
            Public Property PasswordRequiredMessage As StringProperty = New StringProperty("Password is required", Nothing, False)

            '''<item>Confirm password is invalid</item>
            <Ordinal(10)>
            <ID("{5882F52F-E13B-4201-A69C-97C7D98EC92C}")>
            <Caption("Confirm Password Invalid Message")>
            <Access(AccessLevel.Public)>
            Public Property ConfirmPasswordInvalidMessage As StringProperty = New StringProperty("Confirm password is invalid", Nothing, False)

            '''<item>Confirm password is required</item>
            <Ordinal(11)>
            <ID("{62A9BBB7-4936-4A18-9A10-A24AF411C083}")>
            <Caption("Confirm Password Required Message")>
            <Access(AccessLevel.Public)>
            Public Property ConfirmPasswordRequiredMessage As StringProperty = New StringProperty("Confirm password is required", Nothing, False)

            '''<value>true</value>
            <Ordinal(12)>
            <ID("{1033B600-AB2D-4B52-8A92-876E83ED2AF3}")>
            <Caption("Remember Me Required")>
            <Access(AccessLevel.Public)>
            Public Property RememberMeRequired As BooleanProperty = New BooleanProperty(True, "", False)

            '''<item>Remember me next time</item>
            <Ordinal(13)>
            <ID("{F9E1F538-3160-46ED-B7E6-7185CC1EDD4F}")>
            <Caption("Remember Me Title")>
            <Access(AccessLevel.Public)>
            Public Property RememberMeTitle As StringProperty = New StringProperty("Remember me next time", Nothing, False)

            '''<item>Reset Password</item>
            <Ordinal(14)>
            <ID("{84CEAEAD-3C79-4989-BB0E-D4B965E01B85}")>
            <Caption("Reset Password Title")>
            <Access(AccessLevel.Public)>
            Public Property ResetPasswordTitle As StringProperty = New StringProperty("Reset Password", Nothing, False)

            '''<item>RESET PASSWORD</item>
            <Ordinal(15)>
            <ID("{E3C9B5B8-37BF-4EAA-94B7-354E3033E558}")>
            <Caption("Reset Password Button Caption")>
            <Access(AccessLevel.Public)>
            Public Property ResetPasswordButtonCaption As StringProperty = New StringProperty("RESET PASSWORD", Nothing, False)

            '''<item>RESET YOUR PASSWORD</item>
            <Ordinal(16)>
            <ID("{3F5A87E2-6261-4E8D-B10B-D3E916B1EEEB}")>
            <Caption("Reset Password Caption")>
            <Access(AccessLevel.Public)>
            Public Property ResetPasswordCaption As StringProperty = New StringProperty("RESET YOUR PASSWORD", Nothing, False)

            '''<item>Password Reset</item>
            <Ordinal(17)>
            <ID("{5C6095F6-0C95-4FC2-97C0-4EDE4A571A48}")>
            <Caption("Reset Password Alert Header")>
            <Access(AccessLevel.Public)>
            Public Property ResetPasswordAlertHeader As StringProperty = New StringProperty("Password Reset", Nothing, False)

            '''<item>A password reset request has been sent to the inbox of {0}. Please follow the link and reset your password.</item>
            <Ordinal(18)>
            <ID("{174A5046-CEB9-4965-8AF6-A23AF6604258}")>
            <Caption("Reset Password Request Sent Message")>
            <Access(AccessLevel.Public)>
            Public Property ResetPasswordRequestSentMessage As StringProperty = New StringProperty("A password reset request has been sent to the inbox of {0}. Please follow the link and reset your password.", Nothing, False)

            '''<item>Your password does not conform to the security policy. Please choose password that contains letters, numbers and special characters.
            '''
            '''Do your want to reset your password?</item>
            <Ordinal(19)>
            <ID("{D7E43D32-7AD8-4F66-84B1-3EF7E2B944D1}")>
            <Caption("Reset Unsecure Password Message")>
            <Access(AccessLevel.Public)>
            Public Property ResetUnsecurePasswordMessage As StringProperty = New StringProperty($"Your password does not conform to the security policy. Please choose password that contains letters, numbers and special characters.{ControlChars.CrLf}{ControlChars.CrLf}Do your want to reset your password?", Nothing, False)

            '''<item>TRY AGAIN</item>
            <Ordinal(20)>
            <ID("{6684A4E2-AD2A-4886-AEDC-528BCA296E71}")>
            <Caption("Try Again Button Caption")>
            <Access(AccessLevel.Public)>
            Public Property TryAgainButtonCaption As StringProperty = New StringProperty("TRY AGAIN", Nothing, False)

            '''<item>Sign In</item>
            <Ordinal(21)>
            <ID("{FEC26FB1-D379-40AD-AE0C-252131D6C1C6}")>
            <Caption("Sign In With Phone Title")>
            <Access(AccessLevel.Public)>
            Public Property SignInWithPhoneTitle As StringProperty = New StringProperty("Sign In", Nothing, False)

            '''<item>Enter phone number</item>
            <Ordinal(22)>
            <ID("{161EB18F-4EC2-46D8-9A17-3770C3033D64}")>
            <Caption("Enter Phone Number Title")>
            <Access(AccessLevel.Public)>
            Public Property EnterPhoneNumberTitle As StringProperty = New StringProperty("Enter phone number", Nothing, False)

            '''<item>SEND CODE</item>
            <Ordinal(23)>
            <ID("{01285557-6D8E-491E-BEB2-B3840903CA26}")>
            <Caption("Send Code Button Caption")>
            <Access(AccessLevel.Public)>
            Public Property SendCodeButtonCaption As StringProperty = New StringProperty("SEND CODE", Nothing, False)

        End Class

    End Class

End Class
End Namespace
