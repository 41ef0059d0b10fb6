/*
 * Drives the email-and-password sign-in screen. OnCreate styles every control from the login and
 * general view settings, restores the saved email and remember-me state from local storage, and
 * shows the fingerprint option only when the device and settings allow it. A send tap goes through
 * ValidateForm and then Login, which saves the typed credentials before signing in. A successful
 * fingerprint check picks one of three paths: an existing customer ID, stored credentials, or a
 * stored external auth token. The token path goes through PerformLogin, which reports network
 * failures with a retry dialog and other failures with an error dialog.
 */
using System;
using System.Threading.Tasks;

using Android.App;
using Android.Content;
using Android.Views;
using Android.Widget;
using Android.OS;
using Android.Content.PM;
using Android.Support.V4.Hardware.Fingerprint;
using Android.Text.Method;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Android.UI.Helper;

namespace SPOT.Mobile.Client.Android.UI.Login
{
    [Activity (Theme = "@style/MyTheme.Base", Label = "LoginByEmail", ScreenOrientation = ScreenOrientation.Portrait, WindowSoftInputMode = SoftInput.AdjustResize)]
    public class LoginByEmailActivity : BaseAppCompatActivity
    {
        private TextView _btnForgot;
        private TextView _btnSend;
        private EditWithIcon _txtEmail;
        private EditText _txtPassword; //no edit with icon! iconless or the icon will be separated from the PW hint by the PW transform

        private CheckBox _cbRemember;

        /// <summary>
        /// Replaced with a new instance on every TouchClick, so only the most recent fingerprint
        /// prompt's object is referenced here.
        /// </summary>
        private FingerprintCryptoObject FingerprintCryptoObject;

        protected override void OnCreate (Bundle savedInstanceState)
        {
			// The title is assigned before base.OnCreate runs, so the base activity setup already
			// sees the configured title.
			Title = Settings.Views.Login.ViewTitle.Value;

            base.OnCreate (savedInstanceState);

            SetContentView (Resource.Layout.LoginByEmail);
			var loginView = Settings.Views.Login;
			var generalView = Settings.Views.General;

            SetActionBar ();

			ResourceHelpers.SetFrameworkImage ( FindViewById<LinearLayout> (Resource.Id.elBackground), generalView.BackgroundImage);
			ResourceHelpers.SetFrameworkImage ( FindViewById<ImageView> (Resource.Id.ivCompanyLogo), generalView.CompanyLogo);
			ResourceHelpers.SetFrameworkLabelAttributes ( 
				label: FindViewById<TextViewBase> (Resource.Id.txtWelcome),
				text: loginView.WelcomeCaption,
				boldText: loginView.WelcomeCaptionBold,
				description: generalView.ViewTitleFont,
				color: generalView.PrimaryColor);
			
            _btnSend = FindViewById<TextView>(Resource.Id.btnSend);
			// Send uses the primary gradient colours, and Forgot (below) uses the secondary
			// gradient with the same fore colour, boldness and corner radius.
			ResourceHelpers.SetFrameworkButtonAttributes ( 
				btn: _btnSend,
				text: loginView.LoginButtonCaption,
				bold: generalView.ButtonAppearance.ButtonFontBold,
				primaryForeColor: generalView.ButtonAppearance.PrimaryButtonForeColor,
				primaryGradientFromColor: generalView.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
				primaryGradientToColor: generalView.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
				cornerRadiusFactor: generalView.ButtonAppearance.CornerRadiusFactor);

            _btnForgot = FindViewById<TextView> (Resource.Id.btnForgot);
			ResourceHelpers.SetFrameworkButtonAttributes ( 
				btn: _btnForgot,
				text: loginView.ResetPasswordButtonCaption,
				bold: generalView.ButtonAppearance.ButtonFontBold,
				primaryForeColor: generalView.ButtonAppearance.PrimaryButtonForeColor,
				primaryGradientFromColor: generalView.ButtonAppearance.SecondaryButtonBackgroundGradientColor1,
				primaryGradientToColor: generalView.ButtonAppearance.SecondaryButtonBackgroundGradientColor2,
				cornerRadiusFactor: generalView.ButtonAppearance.CornerRadiusFactor);

			_txtEmail = FindViewById<EditWithIcon> (Resource.Id.txtEmail);
			ResourceHelpers.SetFrameworkEditWithIconAttributes ( 
				eni: _txtEmail,
				icon: generalView.InputFields.EmailInputFieldIcon,
				hint: generalView.InputFields.EmailInputFieldHint,
				description: generalView.InputFieldAppearance.InputFieldFont,
				hintColor: generalView.InputFieldAppearance.InputFieldHintTextColor,
				textColor: generalView.InputFieldAppearance.TextColor);

			// The password field is a plain EditText, so its icon is a separate ImageView styled
			// further down rather than part of the field.
			_txtPassword = FindViewById<EditText> (Resource.Id.txtPassword);
			_txtPassword.TransformationMethod = PasswordTransformationMethod.Instance;
			ResourceHelpers.SetFrameworkEditWithIconAttributes ( 
				eni: _txtPassword,
				hint: generalView.InputFields.PasswordInputFieldHint,
				description: generalView.InputFieldAppearance.InputFieldFont,
				hintColor: generalView.InputFieldAppearance.InputFieldHintTextColor,
				textColor: generalView.InputFieldAppearance.TextColor);

			ResourceHelpers.SetFrameworkImage ( FindViewById<ImageView> (Resource.Id.ivPasswordIcon), generalView.InputFields.PasswordInputFieldIcon);

			TextView touchLabel = FindViewById<TextView> (Resource.Id.txtTouchIDHint);
			ResourceHelpers.SetFrameworkLabelAttributes ( 
				label: touchLabel,
				text: generalView.InputFields.TouchIDHint,
				description: generalView.LabelAppearance.LinkTitleFont,
				color: generalView.PrimaryColor);
			
			ImageView touchIcon = FindViewById<ImageView> (Resource.Id.ivTouchIcon);
			ResourceHelpers.SetFrameworkImage ( 
				image: touchIcon, 
				path: generalView.InputFields.TouchIDIcon,
				tintColor: Settings.Views.General.PrimaryColor);

			_cbRemember = FindViewById<CheckBox> (Resource.Id.cbRemeberMe);
			ResourceHelpers.SetFrameworkLabelAttributes ( 
				label: _cbRemember,
				text: loginView.RememberMeTitle,
				description: generalView.MainSubtitleFont,
				color: generalView.LabelAppearance.TextColor);

			// When the RememberMeRequired setting is off, the checkbox is hidden but still read
			// and written, keeping whatever value local storage restores below.
			_cbRemember.Visibility = Settings.Views.Login.RememberMeRequired.Value ? ViewStates.Visible : ViewStates.Gone;

			_btnSend.Click += async (object sender, EventArgs args) =>
            {
				await Login ();
            };

            _btnForgot.Click += (object sender, EventArgs args) =>
            {
                Intent intent = new Intent(this, typeof(LoginResetPasswordActivity));
                StartActivity(intent);
            };

            // This call overrides the AdjustResize mode from the Activity attribute with AdjustPan
            // and keeps the keyboard hidden when the screen opens.
            Window.SetSoftInputMode(SoftInput.StateHidden | SoftInput.AdjustPan);

			var customerID = VELRENIAApp.Services.Customer.GetCustomerID ();
			var ls = VELRENIAApp.Services.Storage.GetLocalStorage ();
			var auxHasCredentials = ls.HasCredentials ();
			var auxHasAuthToken = ls.HasAuthToken ();
			var isAuthtokenOrCredentialsPresent = auxHasCredentials || auxHasAuthToken;
			// Only checks that fingerprint hardware exists, not that any fingerprints are
			// enrolled.
			var isDeviceFingerPrintCapable = FingerprintManagerCompat.From (this.Application).IsHardwareDetected;

			_cbRemember.Checked = ls.RememberMe;
			_txtEmail.Text = ls.EmailAddress;

			// The saved password is filled in only when remember-me is on and the device has no
			// fingerprint hardware; on fingerprint devices the field stays empty.
			if (_cbRemember.Checked && !isDeviceFingerPrintCapable) 
			{
				_txtPassword.Text = ls.Password;
			}

			// The fingerprint label and icon become tappable only when all three hold: a stored
			// credential or token exists, hardware is present, and local authentication is
			// required. Otherwise both are removed from the layout with Gone.
			if(isAuthtokenOrCredentialsPresent && isDeviceFingerPrintCapable && Settings.System.LocalAuthentication.AuthenticationRequired.Value)
            {
				touchLabel.Click += TouchClick;
				touchIcon.Click += TouchClick;

				//auto-start
				if (Settings.Views.Login.LocalAuthenticationAutoStartup.Value)
				{
					// Null sender and args are fine here because TouchClick ignores both.
					TouchClick(null, null);
				}
			} else
			{
				touchLabel.Visibility = ViewStates.Gone;
				touchIcon.Visibility = ViewStates.Gone;
			}
        }

		/// <summary>
		/// Starts a fingerprint prompt and passes Print an async callback that decides how to sign
		/// in. Inside the callback the checks run in order: an existing customer ID leads straight
		/// to ShowMainPage, then stored email and password go to the three-argument Login, then a
		/// stored external token goes to PerformLogin. If none of these is present, nothing
		/// happens.
		/// </summary>
		private void TouchClick(object sender, EventArgs e)
		{
			FingerprintCryptoObject = new FingerprintCryptoObject(this.Application);
			FingerprintCryptoObject.Print(this, async delegate
			{
				var storageService = VELRENIAApp.Services.Storage;
				var localStorage = storageService.GetLocalStorage();
				// The checkbox state is copied into storage here but saved only on the customer-ID
				// path below; the other two paths leave saving to the login methods.
				localStorage.RememberMe = _cbRemember.Checked;

				var aux_alreadyID = VELRENIAApp.Services.Customer.GetCustomerID();

				if (!(string.IsNullOrEmpty(aux_alreadyID)))
				{

					storageService.SaveLocalStorage(localStorage);

					//firebase event-log for fingerprint auth
					VELRENIAApp.EventLogger.NotifyLogin(AndroidApp.VELRENIAApp.Services.Customer, "LOGIN_FINGERPRINT_AUTHENTICATED");


					ShowMainPage();
				}
				else if (localStorage.HasCredentials())
				{

					//firebase event-log for fingerprint auth
					VELRENIAApp.EventLogger.NotifyLogin(AndroidApp.VELRENIAApp.Services.Customer, "LOGIN_FINGERPRINT_CREDENTIALS");


					await Login(localStorage.EmailAddress, localStorage.Password, _cbRemember.Checked);
				} else if (localStorage.HasAuthToken())
				{

					//firebase event-log for fingerprint auth
					VELRENIAApp.EventLogger.NotifyLogin(AndroidApp.VELRENIAApp.Services.Customer, "LOGIN_FINGERPRINT_AUTHTOKEN");


					PerformLogin(localStorage.AuthProvider, localStorage.AuthToken);
				}
			});
		}

		/// <summary>
		/// Declared async void so retry handlers and the fingerprint callback can call it without
		/// awaiting. Every exception must therefore be caught here, because none can reach a
		/// caller.
		/// </summary>
		private async void PerformLogin(string provider, string authToken)
        {
            try
            {
                await RequestWrapper.ExecuteRequest(this, async helper =>
                {
                    // External login and the locality settings refresh both run inside the
                    // wrapper, so the provider and token are stored below only after both succeed.
                    await VELRENIAApp.Services.Customer.LoginViaExternalAuth(provider, authToken);

					await LocalitySettings.Init (CachePolicy.CacheFirst);
                });

                var storageService = VELRENIAApp.Services.Storage;
                var localStorage = storageService.GetLocalStorage();
                localStorage.RememberMe = _cbRemember.Checked;
                localStorage.AuthProvider = provider;
                localStorage.AuthToken = authToken;
                storageService.SaveLocalStorage(localStorage);

                Intent i = new Intent(this, typeof(HomeActivity));
                // NewTask together with ClearTask removes this activity and the rest of the back
                // stack, so Back from Home does not return to the login screens.
                i.SetFlags(ActivityFlags.NewTask | ActivityFlags.ClearTask);
                StartActivity(i);
            }
			catch (SPOTAPINetworkConnectException)
			{
				var errorMsgFormat = Settings.Views.General.AlertsErrors.NetworkConnectError.Value;
				// The configured network error text is used as a format string, with the menu
				// caption filling its {0} placeholder.
				var networkConnectErrMsg = string.Format (errorMsgFormat, Settings.Views.Menu.MenuCaption.Value);

				var builder = new AlertDialog.Builder(this);
				builder.SetTitle (Settings.Views.General.AlertsErrors.ErrorTitle.Value);
				builder.SetMessage(networkConnectErrMsg); 
				builder.SetPositiveButton(Settings.Views.General.Buttons.RetryButtonCaption.Value,(sender,  eventArgs) =>
				{
					// Retry calls PerformLogin again with the same provider and token, so every
					// further network failure shows a new dialog.
					PerformLogin(provider, authToken);
				});
				builder.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption.Value,(sender,  eventArgs) =>
				{
					return;
				});
				builder.Show();
			} 
			catch(SPOTAPIException ex)
			{
				// Trim removes the trailing blank lines when MessageDetails is null; for example,
				// a message "Denied" with no details becomes just "Denied".
				string error = (ex.Message + "\n\n" + (ex.MessageDetails ?? "")).Trim ();
				ShowErrorMessage(error);
			} 
			catch (Exception)
            {
				// Any failure that is neither a network-connect nor an API exception falls back to
				// the generic login error text from settings.
				ShowErrorMessage(Settings.Views.General.AlertsErrors.LoginError);
            }
        }

        private void ShowErrorMessage(string message)
        {
            var builder = new AlertDialog.Builder(this);

			builder.SetTitle (Settings.Views.General.AlertsErrors.ErrorTitle.Value);
            builder.SetMessage(message);
			builder.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption.Value,(sender,  eventArgs) => { return; });
            builder.Show();
        }

        /// <summary>
        /// Nothing is requested when ValidateForm fails, because it has already shown its toast.
        /// </summary>
        private async Task Login()
        {
            if (ValidateForm())
            {
                await RequestWrapper.ExecuteRequest(this, async (helper) =>
                {
                    // An existing customer ID skips the sign-in call entirely and goes Home,
                    // finishing this activity as well as clearing the task.
                    if (!string.IsNullOrEmpty(VELRENIAApp.Services.Customer.GetCustomerID()))
                    {
                        Intent i = new Intent(this, typeof(HomeActivity));
                        i.SetFlags(ActivityFlags.NewTask | ActivityFlags.ClearTask);
                        StartActivity(i);
                        this.Finish();
                    } else {
                        var storageService = VELRENIAApp.Services.Storage;
                        var localStorage = storageService.GetLocalStorage();
                        localStorage.RememberMe = _cbRemember.Checked;
                        localStorage.SkipWelcome = true;
                        localStorage.EmailAddress = _txtEmail.Text;
                        localStorage.Password = _txtPassword.Text;
                        // Clearing the provider and token makes this email sign-in replace any
                        // stored external-token login, so TouchClick later takes the credentials
                        // path instead.
                        localStorage.AuthProvider = null;
                        localStorage.AuthToken = null;
                        // The form values are saved before the sign-in call, so they stay in
                        // storage even if that call throws.
                        storageService.SaveLocalStorage(localStorage);

                        await Login(_txtEmail.Text, _txtPassword.Text, _cbRemember.Checked);
                    }
                });
            }
        }

        private bool ValidateForm()
        {
			// The email is checked against Android's built-in email address pattern, which tests
			// its form only, not whether the address exists.
			bool isEmailValid = global::Android.Util.Patterns.EmailAddress.Matcher(_txtEmail.Text).Matches();
			bool isPasswordValid = !String.IsNullOrWhiteSpace (_txtPassword.Text);
            bool isValid = isEmailValid && isPasswordValid;

			String validationErrorMessage = string.Empty;

			if (!isEmailValid)
			{
				validationErrorMessage = Settings.Views.Login.EmailInvalidMessage.Value;
			}
			if (!isPasswordValid)
			{
				// A newline is added only if an email error already exists. With both fields bad,
				// the toast shows the email message on one line and the password message on the
				// next; with only the password bad, it shows that message alone.
				if (!String.IsNullOrWhiteSpace (validationErrorMessage)) 
				{
					validationErrorMessage = validationErrorMessage + System.Environment.NewLine;
				}
				validationErrorMessage = validationErrorMessage + Settings.Views.Login.PasswordRequiredMessage.Value;
			}

            if (!isValid)
            {
				Toast.MakeText(this.ApplicationContext, validationErrorMessage, ToastLength.Long).Show();
            }

            return isValid;
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            base.BtnBackOnClick(sender, eventArgs);
            // After the base handling, navigation goes back to LoginActivity specifically, not
            // simply to the previous screen.
            GoBackToActivity(typeof(LoginActivity));
        }
    }
}
