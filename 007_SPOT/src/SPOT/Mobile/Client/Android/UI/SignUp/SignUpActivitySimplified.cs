/*
 * Hosts a web sign-up page in a WebView and, once the page reaches its account screen, logs the
 * user in natively with credentials read from that page. OnCreate wires a JavaScript bridge named
 * "Device", whose callbacks are moved onto the UI thread. A URL ending in
 * customer-signup/configuration runs a script that captures the hidden login fields into the
 * credentials field. A later URL ending in /account either logs in with those values or, when none
 * were captured, clears cookies and reloads. TryLoadUrl builds the sign-up URL from server
 * settings and system configuration, then loads it or offers a retry dialog when offline.
 */
using System;
using Android.App;
using Android.Content.PM;
using Android.Net;
using Android.OS;
using Android.Webkit;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Newtonsoft.Json;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    [Activity(Theme = "@style/MyThemeNoTitle", Label = "SignUpSimplified", WindowSoftInputMode = global::Android.Views.SoftInput.AdjustResize, ScreenOrientation = ScreenOrientation.Portrait)]
    public class SignUpActivitySimplified : BaseAppCompatActivity
    {
        /// <summary>
        /// Stays null until the configuration page's script result is deserialized, and is only
        /// read when the /account URL is reported.
        /// </summary>
        JavascriptCredentials credentials;
        /// <summary>
        /// Built on the first successful TryLoadUrl and reused afterwards, so retries and reloads
        /// skip fetching settings again.
        /// </summary>
        string SignupUrl;

        /// <summary>
        /// Yields an object whose Email and Password keys match JavascriptCredentials; each is null
        /// when its element is missing or its value is empty.
        /// </summary>
        private const string getCredentialsFunction = @"(function() {
            var emailInput = document.getElementById('hiddenLogin');
            var passwordInput = document.getElementById('hiddenPassword');
            var emailVal = emailInput && emailInput.value && emailInput.value.length ? emailInput.value : null;
            var passwordVal = passwordInput && passwordInput.value && passwordInput.value.length ? passwordInput.value : null;
			return { 'Email': emailVal, 'Password': passwordVal };
        })();";

        WebView signupView;
        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            Title = Settings.Views.Signup.ViewTitle;
            Window.SetSoftInputMode(global::Android.Views.SoftInput.AdjustResize);
            SetContentView(Resource.Layout.layout_sign_up);
            SetActionBar();
            signupView = FindViewById<WebView>(Resource.Id.web_view);
            // Starts the page without any session left over from an earlier visit.
            ClearCookie();
            CustomClientWebView webViewClient = new CustomClientWebView();
            SuccessSignupJavaScriptInterface javaScriptInterface = new SuccessSignupJavaScriptInterface();
            // Receives page HTML through the bridge's showBody; bridge calls arrive off the UI
            // thread, so the dialog work is posted with RunOnUiThread.
            javaScriptInterface.OnResponse = (body) => {
                RunOnUiThread(() => {
                    if (body.Contains("Unable to load account"))
                    {
                        ClearCookie();
                        StopLoadUrl();
                        // Keeps only the text before the first '<', e.g. "Unable to load
                        // account.<div>..." becomes "Unable to load account.".
                        var errorMessage = body.Substring(0, body.IndexOf('<', 0));
                        // Dismissing the alert closes this activity and opens SignUpActivity in
                        // its place.
                        DialogHelper.ShowAlertDialog(errorMessage, this).DismissEvent += (s, a) =>
                        {
                            Finish();
                            StartActivity(typeof(SignUpActivity));
                        };
                    }
                });
            };
            javaScriptInterface.OnRetrieveData = (url) => {
                RunOnUiThread(() => {
                    if (url.EndsWith("customer-signup/configuration"))
                    {
                        // The script's return value comes back later as a JSON string through the
                        // callback, not from this call.
                        signupView.EvaluateJavascript(getCredentialsFunction, new JavaScriptValueCallback
                        {
                            OnValue = (value) => {
                                credentials = JsonConvert.DeserializeObject<JavascriptCredentials>(value.ToString(),
                                    new JsonSerializerSettings
                                    {
                                        NullValueHandling = NullValueHandling.Ignore
                                    });
                            }
                        });
                        return;
                    }
                    if (url.EndsWith("/account"))
                    {
                        // Clears the page and hands the captured values to the native login.
                        if (credentials != null)
                        {
                            signupView.ClearView();
                            TryLogin(credentials.Email, credentials.Password);
                        }
                        else
                        {
                            // Nothing was captured, so the session is reset and the sign-up page
                            // is loaded again from the start.
                            ClearCookie();
                            TryLoadUrl();
                        }
                        return;
                    }
                });
            };
            signupView.Settings.SetLayoutAlgorithm(WebSettings.LayoutAlgorithm.Normal);
            signupView.Settings.DefaultTextEncodingName = "utf-8";
            // JavaScript must be on for both the "Device" bridge and the credential-reading script
            // to work.
            signupView.Settings.JavaScriptEnabled = true;
            signupView.Settings.DomStorageEnabled = true;
            signupView.Settings.LoadsImagesAutomatically = true;
            // Blocks plain HTTP resources from loading inside an HTTPS page.
            signupView.Settings.MixedContentMode = MixedContentHandling.NeverAllow;
            // Stops the WebView from remembering typed form values.
            signupView.Settings.SaveFormData = false;
            // Page script reaches the bridge methods under the name "Device".
            signupView.AddJavascriptInterface(javaScriptInterface, "Device");
            signupView.SetWebViewClient(webViewClient);
            signupView.ClearCache(true);
            signupView.ClearFormData();
            signupView.ClearHistory();
            TryLoadUrl();
        }

        private void StopLoadUrl()
        {
            signupView.StopLoading();
        }

        private void ClearCookie()
        {
            // Before Lollipop, cookie removal goes through a CookieSyncManager; on newer versions
            // RemoveAllCookies is used with no completion callback.
            if (Build.VERSION.SdkInt < BuildVersionCodes.Lollipop)
            {
                using (var cookieSyncManager = CookieSyncManager.CreateInstance(this))
                {
                    cookieSyncManager.StartSync();
                    var cookieManager = CookieManager.Instance;
                    cookieManager.RemoveAllCookie();
                    cookieManager.RemoveSessionCookie();
                    cookieManager.Flush();
                    cookieSyncManager.StopSync();
                    cookieSyncManager.Sync();
                }
            }
            else
            {
                CookieManager.Instance.RemoveAllCookies(null);
                CookieManager.Instance.RemoveAllCookie();
                CookieManager.Instance.RemoveSessionCookie();
                CookieManager.Instance.Flush();
            }
            // Cache, form data and history are wiped together with the cookies, so a reload starts
            // fresh.
            signupView.ClearCache(true);
            signupView.ClearFormData();
            signupView.ClearHistory();
        }

        /// <summary>
        /// If SelectSignupView or CCSignupURL is empty, it returns without loading anything and
        /// leaves the view blank.
        /// </summary>
        private async void TryLoadUrl()
        {
            if (string.IsNullOrEmpty(SignupUrl))
            {
                GetSettingsReturnObject_SignupSetting settings = null;
                await VELRENIAApp.Services.Customer.GetSettings(_settings =>
                {
                    // Any missing level in the returned settings falls back to an empty
                    // SignupSetting, so the check below reads an object rather than null.
                    settings = _settings?.CustomerConnectSettings?.Signup ?? new GetSettingsReturnObject_SignupSetting();
                });
                if (string.IsNullOrEmpty(settings.SelectSignupView))
                {
                    return;
                }
                if (!string.IsNullOrEmpty(Settings.System.CCSignupURL))
                {
                    var CCURL = Settings.System.CCURL.Value;
                    if (!string.IsNullOrEmpty(CCURL))
                    {
                        // Example: CCURL "{{CCTENANT}}.host" with tenant "t1" becomes "t1.host",
                        // and CCSignupURL "{{CCURL}}/signup" then becomes "t1.host/signup".
                        CCURL = CCURL.Replace("{{CCTENANT}}", Settings.System.CCTenant);
                    }
                    else
                    {
                        CCURL = string.Empty;
                    }
                    SignupUrl = Settings.System.CCSignupURL;
                    SignupUrl = SignupUrl.Replace("{{CCURL}}", CCURL);
                }
                else
                {
                    return;
                }
            }
            // When offline, the dialog appears only while the activity is resumed; otherwise
            // nothing happens.
            if (CheckInternetConnection())
            {
                signupView.LoadUrl(SignupUrl);
            }
            else if (Lifecycle.CurrentState == global::Android.Arch.Lifecycle.Lifecycle.State.Resumed)
            {
                // Retry calls TryLoadUrl again, and Cancel only closes the dialog.
                DialogHelper.DialogHelperArgument args = new DialogHelper.DialogHelperArgument()
                {
                    Title = GetString(Resource.String.error),
                    Text = string.Format(Settings.Views.General.AlertsErrors.NetworkConnectError, GetString(Resource.String.application_name)),
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs
                    {
                        Text = Settings.Views.General.Buttons.RetryButtonCaption,
                        OnClick = (sender, dialog) => TryLoadUrl()
                    },
                    NegativeButton = new DialogHelper.DialogHelperButtonArgs
                    {
                        Text = Settings.Views.General.Buttons.CancelButtonCaption,
                        OnClick = null
                    },
                };
                DialogHelper.CreateDialog(args, this).Show();
            }
        }

        private bool CheckInternetConnection()
        {
            var connectivityManager = GetSystemService(ConnectivityService) as ConnectivityManager;
            var activeNetworkInfo = connectivityManager.ActiveNetworkInfo;
            // A network counts as usable only when it exists and is both available and connected.
            return activeNetworkInfo != null && activeNetworkInfo.IsAvailable && activeNetworkInfo.IsConnected;
        }
        /// <summary>
        /// Back closes the sign-up screen without any further cleanup.
        /// </summary>
        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            Finish();
        }
        /// <summary>
        /// Calls the inherited Login only when both values are non-empty, so partial credentials
        /// are ignored.
        /// </summary>
        private async void TryLogin(string login, string password)
        {
            if (!string.IsNullOrEmpty(login) && !string.IsNullOrEmpty(password))
            {
                await Login(login, password);
            }
        }
    }
}
