/*
 * Builds the welcome screen: each login option (Facebook, email, phone, sign-up link, franchise
 * link) is styled from Settings, or hidden when its setting turns it off. Facebook login runs in
 * three steps. LoginManager's result comes back through OnActivityResult into _fbCallbackManager,
 * which calls the registered callback. On success, a Graph "me" request is sent, and its
 * FacebookRequestCallback tries an external-auth login. If no account matches, it hands the
 * Facebook profile to sign-up. Fingerprint login is offered only to a returning customer, and the
 * sign-up link first fetches remote sign-up settings to decide between a popup and the sign-up
 * screen.
 */
using System.Threading.Tasks;

using Android.App;
using Android.Content;
using Android.Graphics;
using Android.OS;
using Android.Views;
using Android.Widget;

using Xamarin.Facebook;
using Xamarin.Facebook.Login;

using SPOT.Mobile.Client.Android.UI.AppWidget.Pickup;
using SPOT.Mobile.Client.Android.UI.Franchise;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.SignUp;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;

using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using SPOT.Mobile.Client.Android.UI.Helper;

namespace SPOT.Mobile.Client.Android.UI.Login
{
    [Activity(Theme = "@style/MyThemeNoTitle", Label = "LoginActivity", ScreenOrientation = global::Android.Content.PM.ScreenOrientation.Portrait)]
    public class LoginActivity : BaseAppCompatActivity
    {
        /// <summary>
        /// Created in OnCreate and used both to register the Facebook callback and to forward
        /// activity results, so OnActivityResult depends on OnCreate having run.
        /// </summary>
        private ICallbackManager _fbCallbackManager;
        /// <summary>
        /// Replaced with a new instance on every TouchLogin call.
        /// </summary>
        private FingerprintCryptoObject FingerprintCryptoObject;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            PickupService.StartService(this);

            // The SDK is initialised before the callback manager is created and before
            // LoginManager is used later in this method.
            FacebookSdk.SdkInitialize(ApplicationContext);
            _fbCallbackManager = CallbackManagerFactory.Create();

            SetContentView(Resource.Layout.activity_login);

            // Buttons
            FindViewById<ImageView>(Resource.Id.loginRotationSlideImg1).SetImageBitmap(RotationImage(1, Settings.Views.Welcome.Rotation1Image));
            FindViewById<TextView>(Resource.Id.loginRotationSlideText1).Text = Settings.Views.Welcome.Rotation1Caption;

            var background = FindViewById<LinearLayout>(Resource.Id.LoginBackground);

            if(background != null)
                ResourceHelpers.SetFrameworkImage(background, Settings.Views.General.BackgroundImage);

            var fbBtn = FindViewById<TextViewBase>(Resource.Id.loginFBButton);

            // The Facebook button is shown only when an app ID is configured; a null setting or a
            // null or empty Value hides it.
            if (!string.IsNullOrEmpty(Settings.AppStoreSettings.Facebook_AppID?.Value))
            {
                ResourceHelpers.SetFrameworkButtonAttributes(fbBtn,
                    Settings.Views.Welcome.FacebookLoginButtonCaption,
                    Settings.Views.Welcome.FacebookLoginButtonCaptionBold,
                    Settings.Views.General.ButtonAppearance.ButtonFont,
                    Settings.Views.Welcome.FacebookLoginButtonForeColor,
                    Settings.Views.Welcome.FacebookLoginButtonGradientColor1,
                    Settings.Views.Welcome.FacebookLoginButtonGradientColor2,
                    Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
                    

                fbBtn.Click += (sender, args) =>
                {
                    // Requests only the profile and email permissions; the result comes back
                    // through OnActivityResult to the callback registered below.
                    LoginManager.Instance.LogInWithReadPermissions(this, new[] { "public_profile", "email" });
                };
            }
            else
                fbBtn.Visibility = ViewStates.Gone;

            var emailBtn = FindViewById<TextViewBase>(Resource.Id.loginEmailButton);
            ResourceHelpers.SetFrameworkButtonAttributes(emailBtn,
                Settings.Views.Welcome.EmailLoginButtonCaption,
                Settings.Views.Welcome.EmailLoginButtonCaptionBold,
                Settings.Views.General.ButtonAppearance.ButtonFont,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            emailBtn.Click += (sender, args) => StartActivity(new Intent(this, typeof(LoginByEmailActivity)));

            
            var phoneBtn = FindViewById<TextViewBase>(Resource.Id.loginPhoneButton);
            // The click handler and visibility are set only when the button is not hidden, so a
            // hidden phone button has no handler.
            if (!Settings.Views.Welcome.PhoneSigninButtonHidden)
            {
                
                ResourceHelpers.SetFrameworkButtonAttributes(phoneBtn,
                    Settings.Views.Welcome.PhoneSigninButtonCaption,
                    Settings.Views.Welcome.PhoneSigninButtonCaptionBold,
                    Settings.Views.General.ButtonAppearance.ButtonFont,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                    Settings.Views.General.ButtonAppearance.CornerRadiusFactor);


                phoneBtn.Click += (sender, args) => StartActivity(new Intent(this, typeof(SignUpByPhoneActivity)));

	            phoneBtn.Visibility = ViewStates.Visible;
            }
            else
                phoneBtn.Visibility = ViewStates.Gone;
            

            var btnSignupLink = FindViewById<TextViewBase>(Resource.Id.loginSignUpLinkButton);
            ResourceHelpers.SetFrameworkButtonAttributes(btnSignupLink,
                    Settings.Views.Welcome.EmailSignupLinkText,
                    Settings.Views.Welcome.EmailSignupLinkTextBold,
                    Settings.Views.General.LabelAppearance.LinkTitleFont,
                    true,
                    Settings.Views.General.LabelAppearance.TextColor);
            // The sign-up link asks the server first: any BypassWebRequests value other than "1"
            // shows an information popup, and only "1" opens SignUpActivity.
            btnSignupLink.Click += async (s, args) =>
            {
				// GetSignupSettings already replaces null with an empty object, so a missing
				// setting compares as not "1" and leads to the popup.
				if ((await GetSignupSettings()?? new GetSettingsReturnObject_SignupSetting()).BypassWebRequests != "1")
                {
                    AlertDialog.Builder alert = new AlertDialog.Builder(this);
                    alert.SetTitle(Settings.Views.Welcome.EmailSignupPopupTitle);

                    alert.SetMessage(Settings.Views.Welcome.EmailSignupMessage);

                    // The handler is empty, so the button only closes the dialog.
                    alert.SetPositiveButton(Settings.Views.General.Buttons.RetryButtonCaption, (o, eventArgs) => { });

                    alert.Show();
                }
                else
                    StartActivity(typeof(UI.SignUp.SignUpActivity));

            };
            
            var btnFranchiseLink = FindViewById<TextViewBase>(Resource.Id.loginFranchiseLinkButton);
            // The franchise link appears only when the app is a franchise container app.
            if (Settings.System.Franchise.FranchiseIsContainerApp)
            {
                ResourceHelpers.SetFrameworkButtonAttributes(btnFranchiseLink,
                    Settings.Views.Welcome.HomeStoreChangeLinkText,
                    Settings.Views.Welcome.HomeStoreChangeLinkTextBold,
                    Settings.Views.General.LabelAppearance.LinkTitleFont,
                    true,
                    Settings.Views.General.LabelAppearance.TextColor);
                btnFranchiseLink.Click += (sender, arg) => FranchiseActivity.Open(this);
            }
            else
                btnFranchiseLink.Visibility = ViewStates.Gone;

            var callback = new FacebookCallback<LoginResult>();
            // On success the saved sign-up data is cleared first, so the model read next and
            // filled in by the Graph callback does not come from an earlier sign-up attempt.
            callback.HandleSuccess += async (s, e) =>
            {
                var preference = new SignUpSharedPreference(this);
                preference.Clear();

                var model = preference.GetModel();

                var graphCallback = new FacebookRequestCallback(this, model, e.AccessToken);

                var request = GraphRequest.NewMeRequest(e.AccessToken, graphCallback);
                // Default parameters are cleared, and "fields" then asks for exactly the fields
                // that FacebookRequestCallback reads with OptString when it fills the sign-up
                // model.
                request.Parameters.Clear();
                request.Parameters.PutString("fields", "id,name,last_name,first_name,email");

                // Executing the request causes the Graph SDK to call
                // FacebookRequestCallback.OnCompleted with the returned JSON.
                await request.ExecuteAsync().GetAsync();
            };
            callback.HandleCancel += (s, e) => { };
            // When Facebook login fails, the dialog's button dismisses it and sends the user to
            // manual sign-up.
            callback.HandleError += (s, e) =>
            {
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = Settings.Views.Welcome.FacebookConnectionErrorPopupTitle,
                    Text = Settings.Views.Welcome.FacebookProfileConnectionErrorMessage,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs(null, (o, dialog) =>
                    {
                        dialog.Dismiss();
                        StartActivity(typeof(SignUp.SignUpActivity));
                    })
                }, this);
            };
            // Without this registration, results forwarded by OnActivityResult would reach no
            // handler.
            LoginManager.Instance.RegisterCallback(_fbCallbackManager, callback);

			var hasCustomerId = !string.IsNullOrEmpty(VELRENIAApp.Services.Customer.GetCustomerID());
            var localStorage = VELRENIAApp.Services.Storage.GetLocalStorage();
			var hasCredentials = localStorage.HasCredentials();
			var hasAuthToken = localStorage.HasAuthToken();
			// Fingerprint login needs a stored customer ID, stored credentials or an auth token,
			// and the setting that requires local authentication. For example, an ID plus only a
			// token, with the setting on, qualifies.
			if (hasCustomerId && (hasCredentials || hasAuthToken) && Settings.System.LocalAuthentication.AuthenticationRequired)
            {
                var fingerPrintImg = FindViewById<ImageView>(Resource.Id.loginFingerPrinting);

                if (!Settings.Views.Welcome.LocalAuthenticationButtonHidden)
                {
                    ResourceHelpers.SetFrameworkImage(fingerPrintImg,
                        Settings.Views.General.InputFields.TouchIDIcon,
                        Settings.Views.General.PrimaryColor);

                    fingerPrintImg.Click += (sender, args) => { TouchLogin(); };
                }
                else
                    fingerPrintImg.Visibility = ViewStates.Gone;

                // Auto-start runs even when the fingerprint button is hidden.
                if (Settings.Views.Welcome.LocalAuthenticationAutoStartup)
                {
                    TouchLogin();
                }
            }
        }

        /// <summary>
        /// Runs the fingerprint prompt; on success it logs the login and opens HomeActivity as a
        /// new task.
        /// </summary>
        private void TouchLogin()
        {
            FingerprintCryptoObject = new FingerprintCryptoObject(Application);
            FingerprintCryptoObject.Print(this, () =>
            {
                VELRENIAApp.EventLogger.NotifyLogin(AndroidApp.VELRENIAApp.Services.Customer, "LOGIN_AUTO_TOUCH");
                var intent = new Intent(this, typeof(HomeActivity));
                // ClearTask with NewTask removes the login screens from the back stack, so Back
                // from Home cannot return here.
                intent.SetFlags(ActivityFlags.ClearTask | ActivityFlags.NewTask);

                StartActivity(intent);
                Finish();
            }); 
        }

        /// <summary>
        /// Only images after the first are tinted with the primary colour when tinting is enabled;
        /// OnCreate passes 1, so its image is never tinted.
        /// </summary>
        private Bitmap RotationImage(int rotationNumber, SYTANOR.AppFramework.ImageProperty image)
        {
            if (rotationNumber != 1 && Settings.Views.Welcome.ApplyTintToRotationImages)
                return image.BitmapWithTint(Settings.Views.General.PrimaryColor.Color());

            return image.Bitmap();
        }

        /// <summary>
        /// A null result at either level becomes an empty sign-up settings object, so callers never
        /// receive null.
        /// </summary>
        private async Task<GetSettingsReturnObject_SignupSetting> GetSignupSettings() => (await GetCustomerConnectSettings())?.Signup ?? new GetSettingsReturnObject_SignupSetting();

        /// <summary>
        /// Fetches the customer-connect settings remotely only, ignoring the cache. A null response
        /// becomes an empty object inside the wrapped delegate. If that delegate never reaches the
        /// assignment, the local stays null.
        /// </summary>
        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings() {

            GetSettingsReturnObject_CustomerConnectSettings settings = null;
            await RequestWrapper.ExecuteRequest(this, async helper =>
            {

                await VELRENIAApp.Services.Customer.GetSettings(response => {

                    // The response arrives through a callback, so the result is captured in the
                    // outer local.
                    settings = response?.CustomerConnectSettings;

                }, CachePolicy.OnlyRemote);

                if (settings == null)
                {
                    settings = new GetSettingsReturnObject_CustomerConnectSettings();
                }
            });
            
            return settings;
        }

        /// <summary>
        /// Forwards every activity result to the Facebook callback manager so that the LoginManager
        /// flow can finish.
        /// </summary>
        protected override void OnActivityResult(int requestCode, Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
            _fbCallbackManager.OnActivityResult(requestCode, (int)resultCode, data);
        }

        /// <summary>
        /// Receives the Graph "me" response. It tries to log in with the Facebook token, and if the
        /// API rejects it, it stores the profile as a pending sign-up.
        /// </summary>
        private class FacebookRequestCallback : Java.Lang.Object, GraphRequest.IGraphJSONObjectCallback
        {
            public Activity SourceActivity;
            public SignUpModel Model;
            public AccessToken FacebookToken;

            /// <summary>
            /// A nested class cannot reach the activity's instance Settings, so it reads
            /// AndroidApp.Settings directly.
            /// </summary>
            private static SYTANOR.Mobile.Client.AppFramework.AppSettings Settings => AndroidApp.Settings;

            public FacebookRequestCallback(Activity source, SignUpModel model, AccessToken facebookToken)
            {
                SourceActivity = source;
                Model = model;
                FacebookToken = facebookToken;
            }

            /// <summary>
            /// The login and settings refresh run inside the progress helper's using block, so the
            /// helper is disposed when the block ends, including when the login throws.
            /// </summary>
            public async void OnCompleted(Org.Json.JSONObject p0, GraphResponse p1)
            {
                try
                {
                    using (new ProgressHolderHelper(SourceActivity))
                    {
                        await VELRENIAApp.Services.Customer.LoginViaExternalAuth("facebook", FacebookToken.Token);
                        // After a successful external login, settings are refreshed from the
                        // network unless cached, before the confirmation dialog appears.
                        await VELRENIAApp.Services.Customer.GetSettings(null, CachePolicy.NetworkIfNotCached);
                        DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = Settings.Views.Welcome.FacebookWeFoundYouPopupTitle,
                            Text = Settings.Views.Welcome.FacebookWeFoundYouMessage,
                            ActiveButton = new DialogHelper.DialogHelperButtonArgs(null, (o, dialog) =>
                            {
                                var intent = new Intent(SourceActivity, typeof(HomeActivity));
                                intent.SetFlags(ActivityFlags.ClearTask | ActivityFlags.NewTask);
                                // Home opens as a new task, clearing the back stack, when the user
                                // confirms the dialog.
                                SourceActivity.StartActivity(intent);
                            })

                        }, SourceActivity);
                    }

                }
                catch (SPOTAPIException)
                {
                    // OptString returns the named field or an empty default; if p0 is null these
                    // become null.
                    Model.UserInfo.LastName = p0?.OptString("last_name");
                    Model.UserInfo.FirstName = p0?.OptString("first_name");
                    Model.UserInfo.Email = p0?.OptString("email");
                    Model.AuthProviderName = "facebook";
                    // Both the token and the Facebook user id are kept so that sign-up can link
                    // the new account to this Facebook login.
                    Model.AuthToken = FacebookToken.Token;
                    Model.AuthUserId = FacebookToken.UserId;

                    var preference = new SignUpSharedPreference(SourceActivity);
                    // The filled model is saved so that SignUpActivity can read it back from the
                    // shared preference.
                    preference.SetModel(Model);

                    DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                    {
                        Title = Settings.Views.Welcome.FacebookLoginSuccessfulPopupTitle,
                        Text = Settings.Views.Welcome.FacebookLoginSuccessfulMessage,
                        ActiveButton = new DialogHelper.DialogHelperButtonArgs(null, (o, dialog) =>
                        {
                            dialog.Dismiss();
                            SourceActivity.StartActivity(typeof(SignUpActivity));
                        })

                    }, SourceActivity);
                }
            }
        }
    }
}
