/*
 * Background job that redraws the pickup home-screen widget. StartService schedules a one-shot job
 * and a ten-minute periodic job, and each run goes through CreateWidget. CreateWidget loads app
 * settings if needed and paints the widget once without order data. It then asks the API for
 * widget metadata and paints again, showing the On My Way button only when stores came back.
 * BuildUpdate picks a full button layout for a signed-in customer or a login layout otherwise, and
 * every button broadcasts an action back to PickupWidget. _customerService is set in CreateWidget
 * and read by BuildUpdate, so BuildUpdate relies on that call order.
 */
using Android.App;
using Android.App.Job;
using Android.Content;
using Android.Graphics;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Android.UI.LockerDrop;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Android.UI.OnMyWay;
using SPOT.Mobile.Client.Android.UI.Route;
using System;
using System.Linq;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.UI.AppWidget.Pickup
{
    [Service(Permission = "android.permission.BIND_JOB_SERVICE")]
    public class PickupService : JobService
    {
        /// <summary>
        /// The quoted slashes keep '/' literal whatever the current culture, giving two-digit
        /// month, two-digit day and four-digit year.
        /// </summary>
        private const string DateTimeFormat = "MM'/'dd'/'yyyy";

        /// <summary>
        /// These read app-wide state; Settings stays null until AndroidApp.GetApp has completed.
        /// </summary>
        private static VELRENIAApp VELRENIAApp => AndroidApp.VELRENIAApp;
        private static AppSettings Settings => AndroidApp.Settings;

        private CustomerService _customerService;

        public static void StartService(Context context)
        {
            var jobScheduler = (JobScheduler)context.GetSystemService(Context.JobSchedulerService);

            var componentName = new ComponentName(context, Java.Lang.Class.FromType(typeof(PickupService)));
            // Job 1 runs once as soon as any network is available; scheduling again with the same
            // id replaces the pending job.
            var jobInfoBuilder = new JobInfo.Builder(1, componentName);
            jobInfoBuilder.SetRequiredNetworkType(NetworkType.Any);

            jobScheduler.Schedule(jobInfoBuilder.Build());

            componentName = new ComponentName(context, Java.Lang.Class.FromType(typeof(PickupService)));
            jobInfoBuilder = new JobInfo.Builder(2, componentName);
            jobInfoBuilder.SetRequiredNetworkType(NetworkType.Any);
            // 1000 * 60 * 10 = 600000 ms, so job 2 repeats about every ten minutes.
            jobInfoBuilder.SetPeriodic(1000 * 60 * 10);
            jobScheduler.Schedule(jobInfoBuilder.Build());
        }

        /// <summary>
        /// Returning true tells the system the work continues asynchronously. JobFinished is called
        /// from the callback with needsReschedule = !success, so a failed run asks to be retried.
        /// </summary>
        public override bool OnStartJob(JobParameters @params)
        {
            CreateWidget((success) =>
            {
                JobFinished(@params, !success);
            });

            return true;
        }

        /// <summary>
        /// Returning true asks the system to reschedule a job it stopped early.
        /// </summary>
        public override bool OnStopJob(JobParameters @params)
        {
            return true;
        }

        /// <summary>
        /// Being async void, this method catches everything and reports it through the callback as
        /// false. That covers a failed settings load and either widget paint.
        /// </summary>
        public async void CreateWidget(Action<bool> success)
        {
            try
            {
                if (Settings == null)
                {
                    await AndroidApp.GetApp();
                }

                _customerService = VELRENIAApp.Services.Customer;

                // The first paint uses hasOrders = false, so the widget shows the current sign-in
                // state before the slower metadata call finishes.
                await UpdateWidget(false);

                GetWidgetMetadataReturnObject metadata = null;
                // WidgetMetadataUpdate calls the handler before its task completes, so metadata is
                // already set after this await. It stays null when that call failed.
                await WidgetMetadataUpdate((widgetMetadata) =>
                {
                    metadata = widgetMetadata;
                });

                // A null response, null StoreIDs or an empty list all give false, which hides the
                // On My Way button.
                var hasOrders = metadata?.StoreIDs?.Any() ?? false;
                await UpdateWidget(hasOrders);

                success(true);
            }
            catch (Exception)
            {
                success(false);
            }
        }

        public async Task UpdateWidget(bool hasOrders)
        {
            RemoteViews remoteViews = await BuildUpdate(this, hasOrders);

            // Targeting the provider class updates every placed instance of the widget at once.
            var thisWidget = new ComponentName(this, Java.Lang.Class.FromType(typeof(PickupWidget)).Name);
            var manager = global::Android.Appwidget.AppWidgetManager.GetInstance(this);
            manager.UpdateAppWidget(thisWidget, remoteViews);
        }

        public async Task<RemoteViews> BuildUpdate(Context context, bool hasOrders)
        {
            var isAuthenticated = false;
            // A failed authentication check counts as signed out, which leads to the login layout.
            try
            {
                isAuthenticated = await _customerService.IsAuthenticated();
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
                    var customerService = VELRENIAApp.Services.Customer;
                    // Reads the customer from cache first and falls back to the network; the
                    // result arrives through the callback, and any exception leaves customer null.
                    await _customerService.GetCustomer(
                        (result) => customer = result,
                        CachePolicy.CacheElseNetwork);
                }
                catch (Exception)
                {
                    customer = null;
                }
            }

            RemoteViews current;
            // `is object` is a non-null test, so a signed-in user whose customer record could not
            // be loaded still gets the login layout.
            if (isAuthenticated && customer is object)
            {
                // Locker drop-off needs at least one enabled card or the IsAR flag.
                var hassCards = customer.CreditCards.Where(c => !c.CardDisabled).ToArray().Any();
                var showLockerDropOff = hassCards || customer.IsAR;

                current = new RemoteViews(context.PackageName, Resource.Layout.pickup_widget_2x2);

                current.SetTextViewText(Resource.Id.widget_pickup_btn,
                    Settings.Views.Menu.PickupRequestCaption.Value);
                current.SetTextColor(Resource.Id.widget_pickup_btn,
                    new Color(Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor.Value));
                current.SetTextViewText(Resource.Id.widget_pickup_btn, Settings.Views.Menu.PickupRequestCaption.Value);

                Intent intent = new Intent(context, typeof(PickupWidget));
                intent.SetAction(PickupWidget.ActionWidgetReceiver);
                // Each PendingIntent uses request code 0, but their intents have different
                // actions, so the system keeps them as separate PendingIntents.
                PendingIntent pendingIntent = PendingIntent.GetBroadcast(context, 0, intent, 0);
                current.SetOnClickPendingIntent(Resource.Id.widget_pickup_btn, pendingIntent);

                var customerConnectSettings = await GetCustomerConnectSettings();
                var lockerDropOffSettings = customerConnectSettings?.Signup?.AllowLockerDelivery;

                // The locker button needs the local setting, an enabled card or IsAR, and a server
                // value that is null, empty or "1". For example, AllowLockerDelivery "0" hides it,
                // and a missing Signup block shows it.
                if (Settings.Views.Menu.LockerDropOffEnabled.Value && showLockerDropOff &&
                    (string.IsNullOrEmpty(lockerDropOffSettings) || lockerDropOffSettings == "1"))
                {
                    current.SetViewVisibility(Resource.Id.widget_lockers_btn, ViewStates.Visible);
                    current.SetTextViewText(Resource.Id.widget_lockers_btn, Settings.Views.Menu.PickupRequestCaption.Value);
                    current.SetTextColor(Resource.Id.widget_lockers_btn,
                        new Color(Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor.Value));
                    // This later call sets the text that is shown, the locker caption.
                    current.SetTextViewText(Resource.Id.widget_lockers_btn, Settings.Views.Menu.LockerDropOffCaption.Value);

                    intent = new Intent(context, typeof(PickupWidget));
                    intent.SetAction(PickupWidget.ActionWidgetLcokerDropOff);
                    pendingIntent = PendingIntent.GetBroadcast(context, 0, intent, 0);
                    current.SetOnClickPendingIntent(Resource.Id.widget_lockers_btn, pendingIntent);
                }
                else
                {
                    current.SetViewVisibility(Resource.Id.widget_lockers_btn, ViewStates.Gone);
                }

                // On the first paint from CreateWidget hasOrders is false, so this button is
                // hidden until the metadata answer arrives.
                if (Settings.Views.Menu.OnMyWayEnabled.Value && hasOrders)
                {
                    current.SetViewVisibility(Resource.Id.widget_onmyway_btn, ViewStates.Visible);
                    current.SetTextViewText(Resource.Id.widget_onmyway_btn, Settings.Views.Menu.OnMyWayCaption.Value);
                    current.SetTextColor(Resource.Id.widget_onmyway_btn,
                        new Color(Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor.Value));
                    current.SetTextViewText(Resource.Id.widget_onmyway_btn, Settings.Views.Menu.OnMyWayCaption.Value);

                    intent = new Intent(context, typeof(PickupWidget));
                    intent.SetAction(PickupWidget.ActionWidgetOnmyway);
                    pendingIntent = PendingIntent.GetBroadcast(context, 0, intent, 0);
                    current.SetOnClickPendingIntent(Resource.Id.widget_onmyway_btn, pendingIntent);
                }
                else
                {
                    current.SetViewVisibility(Resource.Id.widget_onmyway_btn, ViewStates.Gone);
                }
            }
            else
            {
                // Used when the user is signed out or the customer could not be read; its only
                // button broadcasts the login action.
                current = new RemoteViews(context.PackageName, Resource.Layout.pickup_widget_2x1);

                current.SetTextViewText(Resource.Id.widget_login_btn, Settings.Views.Login.LoginButtonCaption.Value);
                current.SetTextColor(Resource.Id.widget_login_btn,
                    new Color(Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor.Value));

                Intent intent = new Intent(context, typeof(PickupWidget));
                intent.SetAction(PickupWidget.ActionWidgetLogin);
                PendingIntent pendingIntent = PendingIntent.GetBroadcast(context, 0, intent, 0);
                current.SetOnClickPendingIntent(Resource.Id.widget_login_btn, pendingIntent);
            }

            return current;
        }

        /// <summary>
        /// Never returns null: a null response or a missing CustomerConnectSettings gives an empty
        /// object, so callers only need null checks on nested members.
        /// </summary>
        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
        {
            var customerService = VELRENIAApp.Services.Customer;

            GetSettingsReturnObject_CustomerConnectSettings settings = null;
            await customerService.GetSettings(response =>
            {
                settings = response?.CustomerConnectSettings;
            });

            if (settings == null)
            {
                settings = new Core.Services.SPOTAPI.Models.GetSettingsReturnObject_CustomerConnectSettings();
            }

            return settings;
        }

        private async Task WidgetMetadataUpdate(Action<GetWidgetMetadataReturnObject> completionHandler)
        {
            try
            {
                // ServicePointManager values are process-wide, so these lines change every later
                // HTTP connection in the app, not just this request.
                System.Net.ServicePointManager.DnsRefreshTimeout = 0;
                System.Net.ServicePointManager.DefaultConnectionLimit = 80;
                System.Net.ServicePointManager.Expect100Continue = true;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

                // This replaces the global Json.NET defaults, so any later JsonConvert call in the
                // process, including the address extras in AddressActivity, ignores unknown
                // members and skips nulls.
                JsonConvert.DefaultSettings = () => new JsonSerializerSettings
                {
                    MissingMemberHandling = MissingMemberHandling.Ignore,
                    NullValueHandling = NullValueHandling.Ignore
                };

                // Service Request
                var platformHandler = new AppPlatformHandler();
                // A separate client is built for the widget call. It copies the URL, SecurityID
                // and AccountKey from the app's shared client only when those are non-empty, and
                // otherwise keeps its own values.
                var api = new SPOTAPIClient(platformHandler.GetUserAgent(), platformHandler.GetOSDescription());
                api.SetRequestFactory(platformHandler.GetHTTPWebRequestFactory());


                var localCacheService = VELRENIAApp.Services.Storage;
                var localStorage = localCacheService.GetLocalStorage();

                api.QRequestAPIURL = string.IsNullOrEmpty(VELRENIAApp.SPOTAPIClient.QRequestAPIURL) ? api.QRequestAPIURL : VELRENIAApp.SPOTAPIClient.QRequestAPIURL;
                api.SecurityID = string.IsNullOrEmpty(VELRENIAApp.SPOTAPIClient.SecurityID) ? api.SecurityID : VELRENIAApp.SPOTAPIClient.SecurityID;
                api.AccountKey = string.IsNullOrEmpty(VELRENIAApp.SPOTAPIClient.AccountKey) ? api.AccountKey : VELRENIAApp.SPOTAPIClient.AccountKey;

                // Signs in with the credentials stored on the device and asks about invoices from
                // three months before now up to now, both in UTC and formatted with
                // DateTimeFormat.
                var loginArgs = new GetWidgetMetadataArgs
                {
                    Login = new LoginArgs
                    {
                        User = localStorage.EmailAddress,
                        Password = localStorage.Password,
                        AuthProvider = localStorage.AuthProvider,
                        AuthToken = localStorage.AuthToken
                    },
                    Params = new GetInvoiceListArgs
                    {
                        FilterTypeID = 129,
                        StartDate = DateTime.UtcNow.AddMonths(-3).ToString(DateTimeFormat),
                        EndDate = DateTime.UtcNow.ToString(DateTimeFormat)
                    }
                };
                var widgetResponse = await api.GetWidgetMetadata(loginArgs);

                completionHandler(widgetResponse);
            }
            catch (Exception ex)
            {
                // On failure the handler gets null, which CreateWidget treats as no orders.
                Console.WriteLine(ex.Message);
                completionHandler(null);
            }
        }
    }
}
