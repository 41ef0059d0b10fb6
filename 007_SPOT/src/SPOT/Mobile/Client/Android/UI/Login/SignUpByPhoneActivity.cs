/*
 * Runs a two-step phone sign-in. The user enters a phone number and asks the server for a login
 * code, then submits the number with the code to get an authorization token. OnCreate styles the
 * views from Settings and wires both buttons. Each click validates input locally, then calls
 * GenerateMobileLoginCode or ValidateMobileLoginCode, which pass the server result back on the UI
 * thread. A validated code leads to PerformLogin, which signs in, stores the token and restarts at
 * HomeActivity. When stored login data and fingerprint hardware exist, TouchClick can replay the
 * stored data instead.
 */
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.AppWidget.Pickup;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Home;
using System;
using System.Linq;
using Android.App;
using Android.OS;
using Android.Views;
using Android.Widget;
using Android.Support.V4.Hardware.Fingerprint;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using Android.Text;
using Android.Text.Method;

namespace SPOT.Mobile.Client.Android.UI.Login
{
    [Activity(Theme = "@style/MyTheme.Base", Label = "LoginByEmail",
              WindowSoftInputMode = SoftInput.AdjustResize, ScreenOrientation = global::Android.Content.PM.ScreenOrientation.Portrait)]
    public class SignUpByPhoneActivity : BaseAppCompatActivity
    {
        /// <summary>
        /// Provider passed to PerformLogin after a code is validated. PerformLogin then saves it as
        /// the local storage AuthProvider, so a later fingerprint login replays it together with
        /// the saved token.
        /// </summary>
        private const string AuthProvider = "SPOT";

        /// <summary>
        /// Kept as a field because both button handlers read its current text at click time, not
        /// the text present when OnCreate ran.
        /// </summary>
        private EditWithIcon etPhone;

        /// <summary>
        /// Replaced by a new instance on every TouchClick, so only the most recent fingerprint
        /// prompt's object is held.
        /// </summary>
        private FingerprintCryptoObject FingerprintCryptoObject;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Login.ViewTitle;
            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.login_new);
            var pageSettings = Settings.Views.Login;
            var generalSettings = Settings.Views.General;
            SetActionBar();
            ResourceHelpers.SetFrameworkImage(FindViewById<LinearLayout>(Resource.Id.content_page), generalSettings.BackgroundImage);
            ResourceHelpers.SetFrameworkImage(FindViewById<ImageView>(Resource.Id.iv_login_by_email_logo), generalSettings.CompanyLogo);
            ResourceHelpers.SetFrameworkLabelAttributes(FindViewById<TextViewBase>(Resource.Id.tv_login_by_email_title_welcome), pageSettings.WelcomeCaption, pageSettings.WelcomeCaptionBold, generalSettings.ViewTitleFont, generalSettings.PrimaryColor);
            ResourceHelpers.SetFrameworkLabelAttributes(FindViewById<TextViewBase>(Resource.Id.tv_login_step1_title), pageSettings.EnterPhoneNumberTitle, generalSettings.ViewTitleFont, generalSettings.PrimaryColor);
                    
            etPhone = FindViewById<EditWithIcon>(Resource.Id.et_login_step1_phone);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(etPhone, Settings.Views.General.InputFields.PhoneInputFieldIcon, generalSettings.InputFields.PhoneInputFieldHint,
                generalSettings.InputFieldAppearance.InputFieldFont, generalSettings.InputFieldAppearance.InputFieldHintTextColor, generalSettings.InputFieldAppearance.TextColor);
            // The phone field gets a phone keyboard. Its TextChanged handler is built from the
            // array of every configured phone mask value, the same mask settings
            // ValidatePhoneNumber checks later through PhoneValidation.
            etPhone.EditText.InputType = InputTypes.ClassPhone;
            etPhone.EditText.TextChanged += new PhoneEditMaskDelegate(Settings.System.Locality.PhoneMasks.Items.Select(m => m.Mask.Value).ToArray()).Delegate;
            ResourceHelpers.SetFrameworkLabelAttributes((TextView)FindViewById<TextViewBase>(Resource.Id.tv_login_step2_title), pageSettings.EnterConfirmationCodeTitle, generalSettings.ViewTitleFont, generalSettings.PrimaryColor);
            var etCode = FindViewById<EditText>(Resource.Id.et_login_step2_code);
            // The confirmation code is hidden as it is typed, like a password, while the input
            // type below still asks for a numeric keyboard.
            etCode.TransformationMethod = PasswordTransformationMethod.Instance;
            ResourceHelpers.SetFrameworkEditWithIconAttributes(etCode, generalSettings.InputFields.ConfirmationCodeInputFieldHint,
                generalSettings.InputFieldAppearance.InputFieldFont, generalSettings.InputFieldAppearance.InputFieldHintTextColor, generalSettings.InputFieldAppearance.TextColor);
            etCode.InputType = InputTypes.ClassNumber;

            ResourceHelpers.SetFrameworkImage(FindViewById<ImageView>(Resource.Id.iv_login_step2_code), generalSettings.InputFields.ConfirmationCodeInputFieldIcon);
            var tvFingerPrintButton = FindViewById<TextView>(Resource.Id.cl_tv_login_touchid);
            ResourceHelpers.SetFrameworkLabelAttributes(tvFingerPrintButton, generalSettings.InputFields.TouchIDHint, generalSettings.LabelAppearance.LinkTitleFont, generalSettings.PrimaryColor);
            var ivFingerPrintButton = FindViewById<ImageView>(Resource.Id.cl_iv_login_touchid);
            ResourceHelpers.SetFrameworkImage(ivFingerPrintButton, generalSettings.InputFields.TouchIDIcon, Settings.Views.General.PrimaryColor);
            
            var customerService = VELRENIAApp.Services.Customer;
            var localStorage = VELRENIAApp.Services.Storage.GetLocalStorage();
            // Either saved email and password or a saved auth token counts as stored login data.
            // These are the two cases TouchClick can replay.
            bool hasCredentials = localStorage.HasCredentials();
            bool hasAuthToken = localStorage.HasAuthToken();
            var hasSettings = hasCredentials || hasAuthToken;
      
            var fingerprintManager =  FingerprintManagerCompat.From(Application);

            // The fingerprint option needs all four conditions: stored login data, fingerprint
            // hardware, at least one enrolled fingerprint, and local authentication required by
            // settings. If any one fails, the label and icon are set to Gone, so they take no
            // layout space.
            if (hasSettings && fingerprintManager.IsHardwareDetected && fingerprintManager.HasEnrolledFingerprints && Settings.System.LocalAuthentication.AuthenticationRequired)
            {
                tvFingerPrintButton.Click += TouchClick;
                ivFingerPrintButton.Click += TouchClick;
                // Auto startup calls TouchClick directly with null sender and args, which is
                // harmless because TouchClick reads neither.
                if(Settings.Views.Login.LocalAuthenticationAutoStartup)
                    TouchClick(null, null);
            }
            else
            {
                tvFingerPrintButton.Visibility = ViewStates.Gone;
                ivFingerPrintButton.Visibility = ViewStates.Gone;
            }
           
            var loginWithPhonenumberButton = FindViewById<UI.Widget.ViewBase.Button>(Resource.Id.tv_login_step1_send_code);
            ResourceHelpers.SetFrameworkButtonAttributes(loginWithPhonenumberButton,
                                                         Settings.Views.Login.SendCodeButtonCaption,
                                                         Settings.Views.General.ButtonAppearance.ButtonFontBold,
                                                         Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                                         Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                                                         Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                                                         Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                                                         false);

            var loginWithConfirmationCodeButton = FindViewById<UI.Widget.ViewBase.Button>(Resource.Id.tv_login_step2_next);
            ResourceHelpers.SetFrameworkButtonAttributes(loginWithConfirmationCodeButton,
                                                         Settings.Views.Login.SubmitButtonCaption,
                                                         Settings.Views.General.ButtonAppearance.ButtonFontBold,
                                                         Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                                         Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                                                         Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                                                         Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                                                         false);
                  
            // Step one requests a login code. Validation failures have already shown a toast, so
            // the handler simply returns without a request.
            loginWithPhonenumberButton.Click += (sender, args) =>
            {
                var mobileNumber = etPhone.Text;
                if (!ValidatePhoneNumber(mobileNumber))
                {
                    return;
                }
                var requestParams = new GenerateMobileLoginCodeParams
                {
                    PhoneNumber = mobileNumber
                };
                // The callback runs on the UI thread. A failure shows the server's message. A
                // success only confirms that the code was sent, and the user then types it into
                // the code field.
                GenerateMobileLoginCode(requestParams, (result) =>
                {
                    if (!result.Success)
                    {
                        ShowErrorMessage(result.Message);
                        return;
                    }
                    ShowMessage(Settings.AppStoreSettings.AppTitle, Settings.Views.Login.SendCodeSuccessMessage);
                });                              
            };

            // Step two re-validates the phone number because the field may have been edited after
            // the code was sent. Both checks run before any request is made.
            loginWithConfirmationCodeButton.Click += (sender, args) =>
            {
                var mobileNumber = etPhone.Text;
                if (!ValidatePhoneNumber(mobileNumber))
                {
                    return;
                }
                var confirmationCode = etCode.Text;
                if (!ValidateLoginCode(confirmationCode))
                {
                    return;
                }
                // GenerateAuthorizationToken is set so that a successful result carries the
                // AuthorizationToken that PerformLogin needs.
                var requestParams = new ValidateMobileLoginCodeParams
                {
                    PhoneNumber = mobileNumber,
                    MobileLoginCode = confirmationCode,
                    GenerateAuthorizationToken = true
                };

                ValidateMobileLoginCode(requestParams, (result) =>
                {
                    if (!result.Success)
                    {
                        ShowErrorMessage(result.Message);
                        return;
                    }
                    // The login event is logged before PerformLogin starts, so it is recorded even
                    // if the later external-auth sign-in fails.
                    VELRENIAApp.EventLogger.NotifyLogin(AndroidApp.VELRENIAApp.Services.Customer, "LOGIN_BY_MOBILE");
                    PerformLogin(AuthProvider, result.AuthorizationToken);
                });
            };
            // Runs after all wiring and replaces the AdjustResize mode from the Activity attribute
            // with pan mode. It also keeps the keyboard hidden when the screen opens.
            Window.SetSoftInputMode(SoftInput.AdjustPan | SoftInput.StateHidden);
        }

        /// <summary>
        /// Starts a fingerprint prompt. The code in the callback given to Print takes the first
        /// case that matches. If a customer ID is already known, it goes straight to the main page.
        /// Otherwise saved email and password win over a saved token. If neither exists, nothing
        /// happens.
        /// </summary>
        private void TouchClick(object sender, EventArgs e)
        {
            FingerprintCryptoObject = new FingerprintCryptoObject(Application);
            FingerprintCryptoObject.Print(this, async () =>
            {
                if (!string.IsNullOrEmpty(VELRENIAApp.Services.Customer.GetCustomerID()))
                {
                    ShowMainPage();
                }
                else
                {
                    var localStorage = VELRENIAApp.Services.Storage.GetLocalStorage();
                    if (localStorage.HasCredentials())
                    {
                        await Login(localStorage.EmailAddress, localStorage.Password);
                    }
                    else if (localStorage.HasAuthToken())
                    {
                        PerformLogin(localStorage.AuthProvider, localStorage.AuthToken);
                    }
                }
            });
        }

        /// <summary>
        /// Email and password login. The second lambda is the retry action and simply calls Login
        /// again with the same credentials. The error handler prefers a server HTML message when a
        /// SPOTAPIException carries one; every other failure shows the generic LoginError text.
        /// </summary>
        protected async System.Threading.Tasks.Task Login(string login, string password)
        {
            await RequestWrapper.ExecuteRetriableRequest(this,
                async helper => await LoginHandler(login, password, helper),
                async () => await Login(login, password),
                exception =>
                {
                    if (exception is SPOTAPIException)
                    {
                        SPOTAPIException serverErrorEx = (SPOTAPIException)exception;
                        if (!string.IsNullOrEmpty(serverErrorEx.MessageHtml))
                        {
                            DialogHelper.ShowAlertHtmlDialog(serverErrorEx.MessageHtml, this);
                            return;
                        }
                    }
                    DialogHelper.ShowAlertDialog(Settings.Views.General.AlertsErrors.LoginError, this);
                },
                null);
        }

        /// <summary>
        /// Signs in, refreshes the pickup widget and reloads locality settings, in that order,
        /// before deciding where to go. If the session flags a required password change, a Yes/No
        /// dialog is shown: Yes opens the reset-password screen with the login, and No continues to
        /// the main page.
        /// </summary>
        private async System.Threading.Tasks.Task LoginHandler(string login, string password, ProgressHolderHelper helper)
        {
            var session = await VELRENIAApp.Services.Customer.Login(login, password);
            PickupWidget.Update(this);

            await LocalitySettings.Init(CachePolicy.Reload);

            if (session.ChangePassword)
            {
                new DialogHelper.DialogHelperArgument
                {
                    Title = Settings.Views.Login.ViewTitle,
                    Text = Settings.Views.Login.ResetUnsecurePasswordMessage,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs
                    {
                        Text = Settings.Views.General.Buttons.YesButtonCaption,
                        OnClick = (sender, args) =>
                        {
                            LoginResetPasswordActivity.Open(this, login);
                        }
                    },
                    NegativeButton = new DialogHelper.DialogHelperButtonArgs
                    {
                        Text = Settings.Views.General.Buttons.NoButtonCaption,
                        OnClick = (sender, args) =>
                        {
                            ShowMainPage();
                        }
                    }
                }.CreateDialog(this).Show();
            }
            else ShowMainPage();
        }

        /// <summary>
        /// After the base back handling, the user returns to LoginActivity rather than the previous
        /// screen in the stack.
        /// </summary>
        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            base.BtnBackOnClick(sender, eventArgs);

            GoBackToActivity(typeof(LoginActivity));
        }

        /// <summary>
        /// Only checks that the code is non-empty. Any other text, including whitespace, passes,
        /// and format checks are left to the server.
        /// </summary>
        bool ValidateLoginCode(string loginCode)
        {
            if (string.IsNullOrEmpty(loginCode))
            {
                Toast.MakeText(this, Settings.Views.General.ValidationErrors.ConfirmationCodeRequiredError, ToastLength.Short).Show();
                return false;
            }
            return true;
        }


        /// <summary>
        /// Two checks, each ending with a toast and false: an empty value gives the required-field
        /// error, and a value that matches none of the available masks gives the invalid-phone
        /// error.
        /// </summary>
        bool ValidatePhoneNumber(string phoneNumber)
        {
            if (string.IsNullOrEmpty(phoneNumber))
            {
                Toast.MakeText(this, Settings.Views.General.ValidationErrors.PhoneRequiredError, ToastLength.Short).Show();
                return false;
            }

            var phoneModel = new PhoneModel()
            {
                Number = phoneNumber
            };
            if (!PhoneValidation.DoesPhoneMatchAvailableMask(Settings, phoneModel))
            {
                Toast.MakeText(this, Settings.Views.General.ValidationErrors.PhoneInvalidError, ToastLength.Short).Show();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Async void, so no caller can observe its failures; every exception is handled by the
        /// catch blocks here. Local storage changes only after all three server steps succeed:
        /// external-auth login, customer settings (network only if not cached), and a locality
        /// reload. A failure in any step leaves the stored login data untouched.
        /// </summary>
        private async void PerformLogin(string authProvider, string authToken)
        {
            try
            {
                await RequestWrapper.ExecuteRequest(this, async helper =>
                {
                    var customerService = VELRENIAApp.Services.Customer;
                    await customerService.LoginViaExternalAuth(authProvider, authToken);
                    await VELRENIAApp.Services.Customer.GetSettings(null, CachePolicy.NetworkIfNotCached);
                    await LocalitySettings.Init(CachePolicy.Reload);
                });

                var storageService = VELRENIAApp.Services.Storage;
                var localStorage = storageService.GetLocalStorage();
                // Saves the provider and token and clears any saved email and password, so the
                // token pair becomes the stored login that TouchClick replays.
                localStorage.AuthProvider = authProvider;
                localStorage.AuthToken = authToken;
                localStorage.EmailAddress = null;
                localStorage.Password = null;
                storageService.SaveLocalStorage(localStorage);

                PickupWidget.Update(this);
                var intent = new global::Android.Content.Intent(this, typeof(HomeActivity));
                // ClearTask together with NewTask makes HomeActivity the only activity in a fresh
                // task, so Back cannot return to this login screen.
                intent.SetFlags(global::Android.Content.ActivityFlags.ClearTask | global::Android.Content.ActivityFlags.NewTask);
                StartActivity(intent);
            }
            catch (SPOTAPINetworkConnectException)
            {
                var msg = string.Format(Settings.Views.General.AlertsErrors.NetworkConnectError, Settings.Views.Menu.MenuCaption);
                var alert = new AlertDialog.Builder(this);
                alert.SetTitle(Settings.Views.General.AlertsErrors.ErrorTitle);
                alert.SetMessage(msg);
                alert.SetPositiveButton(Settings.Views.General.Buttons.RetryButtonCaption, (sender, eventArgs) =>
                {
                    PerformLogin(authProvider, authToken);
                });
                alert.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption, (sender, eventArgs) =>
                {
                });
                alert.Show();
            }
            catch (SPOTAPIException error)
            {
                // Joins the message and details with a blank line. Trim drops the trailing
                // newlines when details are null, so a message "Invalid code" with no details
                // becomes just "Invalid code".
                var msg = (error.Message + "\n\n" + (error.MessageDetails ?? string.Empty)).Trim();
                ShowErrorMessage(msg);
            }
            catch(Exception)
            {
                ShowErrorMessage(Settings.Views.General.AlertsErrors.LoginError);
            }
        }

        /// <summary>
        /// Async void wrapper for the code request. The server result arrives through a callback,
        /// which logs a generate event and then posts the handler to the UI thread so it can show
        /// dialogs. A null handler means the result is dropped silently.
        /// </summary>
        private async void GenerateMobileLoginCode(GenerateMobileLoginCodeParams args, Action<GenerateMobileLoginCodeReturnObject> handler)
        {
            try
            {
                await RequestWrapper.ExecuteRequest(this, async helper =>
                {
                    await VELRENIAApp.Services.Customer.GenerateMobileLoginCode(args,
                        result =>
                        {
                            VELRENIAApp.EventLogger.NotifyEvent("login_event", new Tuple<string, string>("value", "LOGIN_MOBILE_CODE_GENERATE"));
                            RunOnUiThread(() =>
                            {
                                handler?.Invoke(result);
                            });
                        });
                });
            }
            catch (SPOTAPINetworkConnectException)
            {
                var msg = string.Format(Settings.Views.General.AlertsErrors.NetworkConnectError, Settings.Views.Menu.MenuCaption);
                var alert = new AlertDialog.Builder(this);
                alert.SetTitle(Settings.Views.General.AlertsErrors.ErrorTitle);
                alert.SetMessage(msg);
                alert.SetPositiveButton(Settings.Views.General.Buttons.RetryButtonCaption, (sender, eventArgs) =>
                {
                    // Retry calls this method again with the same parameters and handler, so a
                    // repeated success still reaches the original button callback.
                    GenerateMobileLoginCode(args, handler);
                });
                alert.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption, (sender, eventArgs) =>
                {
                });
                alert.Show();
            }
            catch (SPOTAPIException error)
            {
                var msg = (error.Message + "\n\n" + (error.MessageDetails ?? string.Empty)).Trim();
                ShowErrorMessage(msg);
            }
            catch (Exception error)
            {
                // Unexpected failures show the exception's raw message, unlike PerformLogin's
                // generic text.
                ShowErrorMessage(error.Message);
            }
        }

        /// <summary>
        /// Same structure as GenerateMobileLoginCode but without event logging. The login event is
        /// logged by the button handler only after a successful result.
        /// </summary>
        private async void ValidateMobileLoginCode(ValidateMobileLoginCodeParams args, Action<ValidateMobileLoginCodeReturnObject> handler)
        {
            try
            {
                await RequestWrapper.ExecuteRequest(this, async helper =>
                {
                    await VELRENIAApp.Services.Customer.ValidateMobileLoginCode(args,
                        result =>
                        {
                            RunOnUiThread(() =>
                            {
                                handler?.Invoke(result);
                            });
                        });
                });
            }
            catch (SPOTAPINetworkConnectException)
            {
                var msg = string.Format(Settings.Views.General.AlertsErrors.NetworkConnectError, Settings.Views.Menu.MenuCaption);
                var alert = new AlertDialog.Builder(this);
                alert.SetTitle(Settings.Views.General.AlertsErrors.ErrorTitle);
                alert.SetMessage(msg);
                alert.SetPositiveButton(Settings.Views.General.Buttons.RetryButtonCaption, (sender, eventArgs) =>
                {
                    // Retry resubmits the same phone number and code. The user has no chance to
                    // edit them between attempts.
                    ValidateMobileLoginCode(args, handler);
                });
                alert.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption, (sender, eventArgs) =>
                {
                });
                alert.Show();
            }
            catch (SPOTAPIException error)
            {
                var msg = (error.Message + "\n\n" + (error.MessageDetails ?? string.Empty)).Trim();
                ShowErrorMessage(msg);
            }
            catch (Exception error)
            {
                ShowErrorMessage(error.Message);
            }
        }

        /// <summary>
        /// Alert with the configured error title and a single close button whose handler does
        /// nothing, so dismissing it leaves the screen as it was.
        /// </summary>
        private void ShowErrorMessage(string message)
        {
            var alert = new AlertDialog.Builder(this);
            alert.SetTitle(Settings.Views.General.AlertsErrors.ErrorTitle);
            alert.SetMessage(message);
            alert.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption, (sender, eventArgs) =>
            {
            });
            alert.Show();
        }

        /// <summary>
        /// Same dialog as ShowErrorMessage, except that the caller supplies the title. The
        /// code-sent confirmation uses it with the app title.
        /// </summary>
        private void ShowMessage(string title, string message)
        {
            var alert = new AlertDialog.Builder(this);
            alert.SetTitle(title);
            alert.SetMessage(message);
            alert.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption, (sender, eventArgs) =>
            {
            });
            alert.Show();
        }
    }
}
