/*
 * Sets up the home screen. It loads the layout, finds the menu fragment, starts the pickup
 * service, applies the background and picks a greeting by hour of day. When Google Play Services
 * is available, it creates the notification channel, starts the FCM service and sends the push
 * token to the server. Otherwise it may show a Play Services error dialog. The menu fragment saves
 * and restores its data through the activity's instance-state bundle.
 */
using Android.App;
using Android.Content;
using Android.Gms.Common;
using Android.OS;
using Android.Widget;
using Firebase.Iid;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Services;
using SPOT.Mobile.Client.Android.UI.AppWidget.Pickup;
using SPOT.Mobile.Client.Android.UI.Menu;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Services;
using System;

namespace SPOT.Mobile.Client.Android.UI.Home
{

    [Activity(Label = "Home", Theme = "@style/MyThemeNoTitle")]
    public class HomeActivity : BaseAppCompatActivity
    {
        /// <summary>
        /// Request code passed to the Play Services resolution dialog.
        /// </summary>
        private const int PlayServicesResolutionRequest = 9000;
        private MenuFragment _menuFragment;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.ActivityHome);

            // Kept so that saving and restoring state can be delegated to the menu fragment.
            this._menuFragment = this.FragmentManager.FindFragmentById<MenuFragment>(Resource.Id.menu_fragment);

            PickupService.StartService(this);
            var root = this.FindViewById<RelativeLayout>(Resource.Id.root);
            root.SetFrameworkImage(Settings.Views.General.BackgroundImage);

            CustomerService customerService = VELRENIAApp.Services.Customer;
            TextView welcomeCaption = this.FindViewById<TextView>(Resource.Id.welcomeCaption);
            // Hours 0–11 pick the morning caption, 12–17 the afternoon one and 18–23 the evening
            // one, so 17:59 is afternoon and 18:00 is evening. Each caption is a format string
            // given the first name as argument 0, and the result is trimmed of surrounding
            // whitespace.
            int hour = DateTime.Now.Hour;
            if (hour >= 0 && hour < 12)
            {
                var value = string.Format(Settings.Views.Menu.GoodMorningCaption.Value, customerService.GetCustomerFirstName()).Trim();
                welcomeCaption.SetFrameworkLabelAttributes(value,
                    Settings.Views.Menu.GoodMorningCaptionFont,
                        Settings.Views.Menu.GoodMorningCaptionColor);
            }
            else if (hour >= 12 && hour < 18)
            {
                var value = string.Format(Settings.Views.Menu.GoodAfternoonCaption.Value, customerService.GetCustomerFirstName()).Trim();
                welcomeCaption.SetFrameworkLabelAttributes(value,
                    Settings.Views.Menu.GoodAfternoonCaptionFont,
                        Settings.Views.Menu.GoodAfternoonCaptionColor);
            }
            else
            {
                var value = string.Format(Settings.Views.Menu.GoodEveningCaption.Value, customerService.GetCustomerFirstName()).Trim();
                welcomeCaption.SetFrameworkLabelAttributes(value,
                    Settings.Views.Menu.GoodEveningCaptionFont,
                        Settings.Views.Menu.GoodEveningCaptionColor);
            }

            if (CheckPlayServices())
            {
                CreateNotificationChannel();
                this.StartService(new Intent(this, typeof(FcmNotificationService)));
                SendPushToken();
            }
        }

        protected override void OnRestoreInstanceState(Bundle savedInstanceState)
        {
            base.OnRestoreInstanceState(savedInstanceState);
            // The menu fragment restores its data from the same bundle.
            this._menuFragment.RestoreData(savedInstanceState);
        }

        protected override void OnSaveInstanceState(Bundle outState)
        {
            // The menu fragment writes its data before the base call saves the activity state.
            this._menuFragment.SaveData(outState);
            base.OnSaveInstanceState(outState);
        }

        /// <summary>
        /// Reads the current FCM token and sends it with the app instance ID. Any exception is
        /// swallowed, so on failure the screen carries on and the token is simply not sent.
        /// </summary>
        private async void SendPushToken()
        {
            try
            {
                var token = FirebaseInstanceId.Instance.Token;
                await VELRENIAApp.Services.Customer.SetPushToken(token, VELRENIAApp.Context.AppInstance.InstanceID);
            }
            catch
            {
            }
        }

        private void CreateNotificationChannel()
        {
            // Notification channels exist only from Android 8.0 (API 26), so older versions skip
            // this.
            if (Build.VERSION.SdkInt < BuildVersionCodes.O)
            {
                return;
            }

            var channel = new NotificationChannel("SytanorVelreniaFcmNotifications",
                                                  "FCM Notifications",
                                                  NotificationImportance.Default)
            {
                Description = "Firebase Cloud Messages appear in this channel"
            };

            var notificationManager = (NotificationManager)GetSystemService(NotificationService);
            notificationManager.CreateNotificationChannel(channel);
        }

        /// <summary>
        /// Returns true only when Play Services reports success. Otherwise it shows the resolution
        /// dialog if the error is user resolvable, and returns false.
        /// </summary>
        private bool CheckPlayServices()
        {
            var instance = GoogleApiAvailability.Instance;
            int result = instance.IsGooglePlayServicesAvailable(this);

            if (result != ConnectionResult.Success)
            {
                if (instance.IsUserResolvableError(result))
                {
                    instance.GetErrorDialog(this, result, PlayServicesResolutionRequest).Show();
                }

                return false;
            }

            return true;
        }
    }
}
