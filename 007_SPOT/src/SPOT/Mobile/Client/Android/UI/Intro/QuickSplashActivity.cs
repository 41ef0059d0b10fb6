/*
 * Shows the launcher splash screen and sends the user on to the right first screen. OnCreate sets
 * process-wide TLS and crash logging, and fills the welcome texts, background and logo from
 * embedded resources. It shows a progress bar after three seconds and starts InitializeApp. If the
 * launching intent has a "velrenia_action" extra, HandleFirebaseIntent runs first and may open
 * that action's screen and finish the splash. InitializeApp awaits that task and calls
 * OpenFirstScreen only if the splash is still open. OpenFirstScreen loads settings from source or
 * cache, handles the franchise container case, then opens the franchise, login/welcome or home
 * screen.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;
using System.Timers;

using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.OS;
using Android.Support.V7.App;
using Android.Support.V4.Hardware.Fingerprint;
using Android.Views;
using Android.Widget;

using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Franchise;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Android.UI.OnMyWay;
using SPOT.Mobile.Client.Android.UI.Route;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using SPOT.Mobile.Client.Android.UI.LockerDrop;
using Extensions = SPOT.AppFramework.Extensions;

namespace SPOT.Mobile.Client.Android.UI.Intro
{
    /// <summary>
    /// Defaults for the splash text; Newtonsoft starts from these initializers, so any field
    /// missing from the JSON resource keeps the value set here.
    /// </summary>
    internal class AndroidSplashStartupValues
    {
        public int    PrimaryColor    = (int)DALTETECColor.DarkBlue;
        public string WelcomeMessage1 = "Welcome To";
        public string WelcomeMessage2 = "YOUR DRYCLEANER";
    }

    /// <summary>
    /// NoHistory keeps the splash off the back stack once another activity starts, and MainLauncher
    /// makes it the app's entry point.
    /// </summary>
    [Activity(Theme = "@style/MyThemeNoTitle", MainLauncher = true, NoHistory = true, ScreenOrientation = ScreenOrientation.Portrait)]
    public class QuickSplashActivity : AppCompatActivity
    {
        /// <summary>
        /// Disposed either by its own Elapsed handler or by OnDestroy; each path nulls the field so
        /// the other one skips it.
        /// </summary>
        private Timer timer;
        /// <summary>
        /// Starts as an already completed task, so the await in InitializeApp goes straight through
        /// when there is no action extra.
        /// </summary>
        private Task firebaseIntentTask = Task.CompletedTask;

        private VELRENIAApp      VELRENIAApp   => AndroidApp.VELRENIAApp;
        private AppSettings Settings => AndroidApp.Settings;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            // The action is handled only when the app object already exists, because
            // HandleFirebaseIntent calls its services at once without waiting for
            // AndroidApp.GetApp.
            if (Intent.Extras != null && Intent.Extras.ContainsKey("velrenia_action") && AndroidApp.VELRENIAApp != null)
            {
                firebaseIntentTask = HandleFirebaseIntent();
            }

            // These ServicePointManager settings hold for the whole process, so HTTP calls made
            // later use TLS 1.2.
            System.Net.ServicePointManager.Expect100Continue    = true;
            System.Net.ServicePointManager.SecurityProtocol     = System.Net.SecurityProtocolType.Tls12;
            // Both handlers wrap the original exception in one labelled with its source, then
            // write it through WriteCrashReport.
            AppDomain.CurrentDomain.UnhandledException         += (s, e) => LogUnhandledException(new Exception("CurrentDomainOnUnhandledException", e.ExceptionObject as Exception));
            System.Threading.Tasks.TaskScheduler.UnobservedTaskException += (s, e) => LogUnhandledException(new Exception("TaskSchedulerOnUnobservedTaskException", e.Exception));

            SetContentView(2131427572);

            // The JSON resource overrides only the fields it contains; the rest keep the class
            // defaults.
            AndroidSplashStartupValues values = Newtonsoft.Json.JsonConvert.DeserializeObject<AndroidSplashStartupValues>(
                Extensions.ExtractResourceString(GetType(), "SPOT.Mobile.Client.Android.Resources.AndroidSplashStartupValues.json"));

            // Color(int) reads the value as packed ARGB.
            Color textColor             = new Color(values.PrimaryColor);
            TextView welcomeMessage1 = FindViewById<TextView>(2131231081);
            welcomeMessage1.Text         = values.WelcomeMessage1;
            welcomeMessage1.SetFont(DALTETECFonts.MainTitle.FontName, (float)DALTETECFonts.MainTitle.FontSize);
            welcomeMessage1.SetTextColor(textColor);

            TextView welcomeMessage2 = FindViewById<TextView>(2131231080);
            welcomeMessage2.Text         = values.WelcomeMessage2;
            welcomeMessage2.SetFont(DALTETECFonts.MainTitle.FontName, (float)DALTETECFonts.MainTitle.FontSize);
            welcomeMessage2.SetTextColor(textColor);

            // The background and the logo come from resources in the assembly of
            // Client.AppFramework.App, not from this activity's assembly.
            var backgroundData        = Extensions.ExtractResourceBytes(typeof(Client.AppFramework.App), "SPOT.Mobile.Client.AppFramework.Background.jpg");
            Bitmap bitmapBG           = BitmapFactory.DecodeByteArray(backgroundData, 0, backgroundData.Length);

            FindViewById<LinearLayout>(2131231358).Background = new BitmapDrawable(Resources, bitmapBG);

            var companyLogoData       = Extensions.ExtractResourceBytes(typeof(Client.AppFramework.App), "SPOT.Mobile.Client.AppFramework.CompanyLogo@3x.png");
            Bitmap companyLogo        = BitmapFactory.DecodeByteArray(companyLogoData, 0, companyLogoData.Length);

            FindViewById<ImageView>(2131231079).SetImageBitmap(companyLogo);

            LinearLayout progressBar = FindViewById<LinearLayout>(2131231269);
            // The System.Timers timer fires on a thread-pool thread, so the progress bar is shown
            // through RunOnUiThread; the handler disposes the timer, so it acts only once.
            timer = new Timer {Interval = 3000 };

            timer.Elapsed += (object o, ElapsedEventArgs args) =>
            {
                timer.Dispose();
                timer = null;

                RunOnUiThread(() => progressBar.Visibility = ViewStates.Visible);
            };
            timer.Start();

            // InitializeApp is async void, so OnCreate returns before it finishes.
            InitializeApp();
        }

        /// <summary>
        /// Errors in the authentication check count as not signed in, and a failed customer fetch
        /// leaves customer null; in either case the splash is left open and the normal startup
        /// continues. Only a signed-in user with a loaded customer gets Home plus the action's
        /// screen, after which the splash finishes.
        /// </summary>
        private async Task HandleFirebaseIntent()
        {
            bool isAuthenticated       = false;

            try
            {
                isAuthenticated        = await VELRENIAApp.Services.Customer.IsAuthenticated();
            }
            catch (Exception)
            {
                isAuthenticated = false;
            }

            GetCustomerReturnObject customer = null;

            if (isAuthenticated)
            {
                try
                {
                    await VELRENIAApp.Services.Customer.GetCustomer((GetCustomerReturnObject result) =>
                    {
                        customer = result;
                    }, CachePolicy.IfNotPresentNeedRefresh);
                }
                catch (Exception)
                {
                    customer = null;
                }
            }

            if (isAuthenticated && customer != null)
            {
                // Home is started first with ClearTop so that the action's screen lies on top of
                // it and Back returns to Home.
                Intent intent        = new Intent(new Intent(this, typeof(HomeActivity)));
                intent.SetFlags        (ActivityFlags.ClearTop);
                StartActivity          (intent);

                // The action is read from the activity's own launching Intent, not from the local
                // intent just built.
                string action        = Intent.Extras.GetString("velrenia_action");
                if (action != null)
                {
                    switch (action)
                    {
                        // Each known action opens its screen above Home. An unknown action returns
                        // before Finish, so InitializeApp continues into OpenFirstScreen.
                        case "pickuprequest":
                            intent       = new Intent(this, typeof(RoutePickupActivity));
                            intent.AddFlags(ActivityFlags.BroughtToFront);
                            break;
                        case "deliveryrequest":
                            intent       = new Intent(this, typeof(RoutePickupActivity));
                            // A delivery request uses the pickup screen with the pickup section
                            // hidden.
                            intent.PutExtra("HidePickupSection", true);
                            intent.AddFlags(ActivityFlags.BroughtToFront);
                            break;
                        case "onmyway":
                            intent       = new Intent(this, typeof(OnMyWayActivity));
                            intent.AddFlags(ActivityFlags.BroughtToFront);
                            break;
                        case "lockerdropoff":
                            intent       = new Intent(this, typeof(LockerIdActivity));
                            intent.AddFlags(ActivityFlags.BroughtToFront);
                            break;
                        default:
                            return;
                    }
                    StartActivity        (intent);
                }

                Finish();
            }
        }

        protected override void OnDestroy()
        {
            // The timer is still set only if the splash closes before the three-second tick.
            if (timer != null)
            {
                timer.Dispose();
                timer = null;
            }

            base.OnDestroy();
        }

        private static void LogUnhandledException(Exception exception)
        {
            // Example report: "Time: <local time>", a line "Error: Unhandled Exception", then the
            // exception's full ToString text.
            WriteCrashReport(string.Format("Time: {0}\r\nError: Unhandled Exception\r\n{1}", DateTime.Now, exception));
        }

        private static void WriteCrashReport(string crashReport)
        {
            try
            {
                // WriteAllText replaces the file, so only the latest report is kept, and any I/O
                // error is swallowed so the handler cannot throw.
                File.WriteAllText(System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments), "VELRENIAAndroid.log"), crashReport);
            }
            catch
            {}
        }

        /// <summary>
        /// The steps run in order: create the app, attach the event logger, clear saved sign-up
        /// data, wait for the push action, and only then choose the first screen.
        /// </summary>
        private async void InitializeApp()
        {
            await AndroidApp.GetApp();
            VELRENIAApp.InitializeEventLogger(new Code.EventLogger(this));
            using (var signUpPreference = new SignUp.SignUpSharedPreference(this))
            {
                signUpPreference.Clear();
            }
            // A push's screen opens first; the splash goes on only where the push opened none.
            await firebaseIntentTask;
            if (IsFinishing) return;
            OpenFirstScreen();
        }

        private void OpenLoginScreen()
        {
            // The local storage SkipWelcome flag chooses between LoginActivity and the welcome
            // screen.
            Intent loginIntent = new Intent(
                this, 
                VELRENIAApp.Services.Storage.GetLocalStorage().SkipWelcome 
                ? typeof(Login.LoginActivity) 
                : typeof(Login.WelcomeActivity));
            StartActivity(loginIntent);
            Finish();
        }

        private void OpenHomeScreen()
        {
            // The splash may have been closed while the settings loaded (a push's screen is handled before).
            if (IsFinishing) return;

            // Records this start as an automatic login, since the saved session is reused without
            // the user signing in.
            VELRENIAApp.EventLogger.NotifyLogin(AndroidApp.VELRENIAApp.Services.Customer, "LOGIN_AUTO");

            Intent loginIntent = new Intent(this, typeof(Home.HomeActivity));
            StartActivity(loginIntent);
            Finish();
        }

        private void OpenFranchiseScreen()
        {
            FranchiseActivity.Open(this);
            Finish();
        }

        /// <summary>
        /// Container app: if the metastore cache holds node instances, settings and API clients are
        /// rebuilt from them. If it holds none, the API cache is cleared, settings are fetched
        /// fresh and the franchise picker opens.
        /// </summary>
        private async void OpenFirstScreen()
        {
            try
            {
                if (Settings.System.Franchise.FranchiseIsContainerApp.Value)
                {
                    MetaStoreCache metastoreCache = await VELRENIAApp.Services.MetaStore.GetMetastoreCacheAsync();
                    if (metastoreCache.MetaStoreNodeInstances != null && metastoreCache.MetaStoreNodeInstances.Count > 0)
                    {
                        VELRENIAApp.ResetSettings();
                        VELRENIAApp.InitializeSettings(metastoreCache.MetaStoreNodeInstances, false);
                        VELRENIAApp.InitializeAPIClients();
                    }
                    else
                    {
                        VELRENIAApp.SPOTAPIManager.ClearCache();
                        await LoadSettings(CachePolicy.RetrieveFromSource, true);
                        OpenFranchiseScreen();
                        return;
                    }
                }

                // Settings are fetched from source when the stored timestamp is more than 86400
                // seconds (one day) old; e.g. stored 1000 and now 87401 gives 86401, so it
                // refreshes and saves 87401. A difference of exactly 86400 still reads from the
                // cache.
                if (DateTimeOffset.Now.ToUnixTimeSeconds() - SharedHelper.GetSettingsTimestampKey(this) > 86400)
                {
                    await LoadSettings(CachePolicy.RetrieveFromSource, true);
                    SharedHelper.SetSettingsTimestampKey(this, DateTimeOffset.Now.ToUnixTimeSeconds());
                }
                else
                {
                    await LoadSettings(CachePolicy.RetrieveFromCache, true);
                }
                
                if (await VELRENIAApp.Services.Customer.IsAuthenticated())
                {
                    // On Android 6.0 (API 23) or later, when local authentication is required and
                    // the device has fingerprint hardware with enrolled fingerprints, a signed-in
                    // user goes to the login screen instead of Home. Without fingerprint support
                    // the user goes straight to Home.
                    if (Build.VERSION.SdkInt >= BuildVersionCodes.M && Settings.System.LocalAuthentication.AuthenticationRequired.Value)
                    {
                        FingerprintManagerCompat fingerprintManager = FingerprintManagerCompat.From(Application);
                        if (fingerprintManager.IsHardwareDetected && fingerprintManager.HasEnrolledFingerprints)
                        {
                            OpenLoginScreen();
                            return;
                        }
                    }

                    OpenHomeScreen();
                }
                else
                {
                    OpenLoginScreen();
                }
            }
            catch (Exception)
            {
                // Any failure above, including in settings loading, falls back to the franchise
                // picker in container mode and otherwise to the login screen.
                if (Settings.System.Franchise.FranchiseIsContainerApp.Value)
                {
                    OpenFranchiseScreen();
                    return;
                }

                OpenLoginScreen();
            }
        }

        /// <summary>
        /// Awaits task.Task, so it returns only once the GetSettings callback, the retry path or
        /// the error path completes the source. The requests run in order: allowed states for
        /// StateNameValidator, then locality settings, then customer settings.
        /// </summary>
        private async Task LoadSettings(CachePolicy cachePolicy = CachePolicy.IfNotPresentNeedRefresh, bool showError = true)
        {
            TaskCompletionSource<bool> task = new TaskCompletionSource<bool>();

            async Task taskFunction()
            {
                await VELRENIAApp.Services.Customer.GetStates((List<StateModel> states) =>
                {
                    StateNameValidator.AllowedStates = states.ToArray();
                }, cachePolicy);

                await LocalitySettings.Init(cachePolicy);

                await VELRENIAApp.Services.Customer.GetSettings((GetSettingsReturnObject _settings) =>
                {
                    task.TrySetResult(true);
                }, cachePolicy);
            }

            if (showError)
            {
                // The second delegate runs LoadSettings again with the same cache policy and then
                // completes this call's source.
                await RequestWrapper.ExecuteRetriableRequest(this, async (ProgressHolderHelper helper) =>
                {
                    await taskFunction();
                }, async () => { await LoadSettings(cachePolicy, true); task.TrySetResult(true); }, null, null);
            }
            else
            {
                try
                {
                    taskFunction().RunSynchronously();
                }
                catch (Exception)
                {
                    // An exception still completes the source, so the final await does not wait
                    // forever.
                    task.TrySetResult(true);
                }
            }

            await task.Task;
        }
    }
}
