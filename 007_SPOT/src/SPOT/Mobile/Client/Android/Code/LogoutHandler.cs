using System;
using Android.App;
using Android.Content;
using Android.Widget;
using SPOT.Mobile.Client.Android.Services;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// The server no longer takes the customer's login: logs out as the menu's Log Out does and opens the login screen.
    /// </summary>
    public static class LogoutHandler
    {
        public static async void PerformLogout(Activity activity, SPOTAPILoginException exception)
        {
            var app = AndroidApp.VELRENIAApp;
            try
            {
                app.EventLogger?.NotifyLogout();
                await app.Services.Customer.Logout(app.Context.AppInstance.AppID);
                activity.StopService(new Intent(activity, typeof(FcmNotificationService)));
                ((NotificationManager)activity.GetSystemService(Context.NotificationService))
                    .DeleteNotificationChannel(FcmNotificationService.CHANNEL_ID);
            }
            catch (Exception e)
            {
                app.Logger.Error("Logout ERROR: " + e.Message);
            }

            var intent = new Intent(activity, typeof(LoginActivity));
            intent.SetFlags(ActivityFlags.NewTask | ActivityFlags.ClearTask);
            activity.RunOnUiThread(() =>
            {
                Toast.MakeText(activity, exception.Message, ToastLength.Long).Show();
                activity.StartActivity(intent);
            });
        }
    }
}
