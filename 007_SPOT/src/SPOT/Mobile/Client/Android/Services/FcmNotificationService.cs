/*
 * Handles incoming Firebase Cloud Messaging messages and turns each into an in-app dialog or a
 * system notification. OnMessageReceived first makes sure the app is initialised, then checks
 * authentication and loads the customer. Only an authenticated customer with a "velrenia_action"
 * data entry gets action-specific handling. If the current activity has window focus, a dialog is
 * shown whose OK button opens the screen for the action; if an activity exists without focus, a
 * notification opening that screen is posted. Other cases fall back to
 * LuanchNewActivityNotification, which posts a notification opening QuickSplashActivity.
 */
using Android.App;
using Android.Content;
using Android.Media;
using Android.OS;
using Android.Support.V4.App;
using Firebase.Messaging;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Intro;
using SPOT.Mobile.Client.Android.UI.LockerDrop;
using SPOT.Mobile.Client.Android.UI.OnMyWay;
using SPOT.Mobile.Client.Android.UI.Route;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System;
using System.Linq;

namespace SPOT.Mobile.Client.Android.Services
{
    /// <summary>
    /// Not exported, so other apps cannot start this service. The intent filter subscribes it to
    /// Firebase messaging events.
    /// </summary>
    [Service(Enabled = true, Exported = false)]
    [IntentFilter(new String[] { "com.google.firebase.MESSAGING_EVENT" }, Priority = 100)]
    public class FcmNotificationService : FirebaseMessagingService
    {
        private static VELRENIAApp VELRENIAApp => AndroidApp.VELRENIAApp;
        private static AppFramework.AppSettings Settings => AndroidApp.Settings;

        // Serves as both the notification id and the pending intent request code on API 26 and
        // later. Each new notification posted there therefore replaces the previous one with the
        // same id.
        public const int NOTIFICATION_ID = 100010;
        // Channel id given to NotificationCompat.Builder for notifications on API 26 and later.
        public const string CHANNEL_ID = "SytanorVelreniaFcmNotifications";
        public const string CHANNEL_NAME = "FCM Notifications";

        //Notification Action
        public const string ActionOnmyway = "OnMyWayAction";
        public const string ActionLoсkerDropOff = "LockerDropOffAction";
        public const string ActionDelivery = "DeliveryAction";
        public const string ActionPickup = "PickupAction";

        // Declared async void to override the framework callback, so the framework does not wait
        // for the awaits that follow.
        public override async void OnMessageReceived(RemoteMessage message)
        {
            // A null Settings is taken to mean the app is not set up yet. GetApp initialises it,
            // and if it returns false the message is dropped without any notification.
            if (Settings == null)
            {
                if (!await AndroidApp.GetApp()) return;
            }

            RemoteMessage.Notification notif = message.GetNotification();

            bool isAuthenticated = false;
            // Any failure of the authentication check counts as not authenticated, which sends the
            // message down the generic notification path.
            try
            {
                isAuthenticated = await VELRENIAApp.Services.Customer.IsAuthenticated();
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
                    // The callback sets the local, so a failure or an unset result leaves customer
                    // null and also leads to the generic notification.
                    await VELRENIAApp.Services.Customer.GetCustomer((result) =>
                    {
                        customer = result;
                    }, CachePolicy.LoadAndCache);
                }
                catch (Exception)
                {
                    customer = null;
                }
            }

            // All three conditions are needed for action handling; missing any of them leads to
            // the generic notification at the end.
            if (isAuthenticated && customer != null && message.Data.ContainsKey("velrenia_action"))
            {
                Intent intent = null;
                // With no current activity there is nothing to show a dialog on or to check focus
                // against, so the generic splash notification is posted.
                if (VelreniaApplication.CurrentActivity == null)
                {
                    LuanchNewActivityNotification(message);
                    return;
                }
                // Focus means the user is looking at the app, so a dialog is used instead of a
                // notification.
                if (VelreniaApplication.CurrentActivity.HasWindowFocus)
                {
                    DialogHelper.DialogHelperArgument args = new DialogHelper.DialogHelperArgument()
                    {
                        Title = notif.Title,
                        Text = notif.Body,
                    };

                    // Each recognised action gets an OK button that opens its screen and dismisses
                    // the dialog. An unrecognised action returns without showing anything.
                    switch (message.Data["velrenia_action"])
                    {
                        case "pickuprequest":
                            args.DefaultButton = new DialogHelper.DialogHelperButtonArgs()
                            {
                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                OnClick = (sender1, dialog1) =>
                                {
                                    intent = new Intent(this, typeof(RoutePickupActivity));
                                    VelreniaApplication.CurrentActivity.StartActivity(intent);

                                    // Close dialog box
                                    dialog1.Dismiss();
                                },
                            };
                            break;

                        case "deliveryrequest":
                            args.DefaultButton = new DialogHelper.DialogHelperButtonArgs()
                            {
                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                OnClick = (sender1, dialog1) =>
                                {
                                    // A delivery request reuses RoutePickupActivity with
                                    // HidePickupSection set to true.
                                    intent = new Intent(this, typeof(RoutePickupActivity));
                                    intent.PutExtra("HidePickupSection", true);
                                    VelreniaApplication.CurrentActivity.StartActivity(intent);

                                    // Close dialog box
                                    dialog1.Dismiss();
                                },
                            };
                            break;

                        case "lockerdropoff":
                            args.DefaultButton = new DialogHelper.DialogHelperButtonArgs()
                            {
                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                OnClick = (sender1, dialog1) =>
                                {
                                    intent = new Intent(this, typeof(LockerIdActivity));
                                    VelreniaApplication.CurrentActivity.StartActivity(intent);

                                    // Close dialog box
                                    dialog1.Dismiss();
                                },
                            };
                            break;

                        case "onmyway":
                            args.DefaultButton = new DialogHelper.DialogHelperButtonArgs()
                            {
                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                OnClick = (sender1, dialog1) =>
                                {
                                    intent = new Intent(this, typeof(OnMyWayActivity));
                                    VelreniaApplication.CurrentActivity.StartActivity(intent);

                                    // Close dialog box
                                    dialog1.Dismiss();
                                },
                            };
                            break;

                        default:
                            return;
                    }

                    // This handler runs off the UI thread. Posting to the window's DecorView
                    // queues the dialog onto the UI thread, where Android requires dialogs to be
                    // shown.
                    VelreniaApplication.CurrentActivity.Window.DecorView.Post(() =>
                    {
                        SYTANOR.Mobile.Client.Android.Code.DialogHelper.ShowDialog(args, VelreniaApplication.CurrentActivity);
                    });
                }
                else
                {
                    // A customer counts as having a card when at least one card is not disabled or
                    // IsAR is true. This value only gates the locker drop-off notification.
                    bool hasCard = customer.CreditCards.Where(c => !c.CardDisabled).ToArray().Any() || customer.IsAR == true;

                    //Creat intent for notification
                    switch (message.Data["velrenia_action"])
                    {
                        case "pickuprequest":
                            intent = new Intent(this, typeof(RoutePickupActivity));
                            break;

                        case "deliveryrequest":
                            intent = new Intent(this, typeof(RoutePickupActivity));
                            intent.PutExtra("HidePickupSection", true);
                            break;

                        case "lockerdropoff":
                            // Locker drop-off and on-my-way notifications are posted only when
                            // their menu feature is on, and locker drop-off also needs a card.
                            // Otherwise the message is dropped silently.
                            if (Settings.Views.Menu.LockerDropOffEnabled.Value && hasCard)
                            {
                                intent = new Intent(this, typeof(LockerIdActivity));
                            }
                            else
                            {
                                return;
                            }
                            break;

                        case "onmyway":
                            if (Settings.Views.Menu.OnMyWayEnabled.Value)
                            {
                                intent = new Intent(this, typeof(OnMyWayActivity));
                            }
                            else
                            {
                                return;
                            }
                            break;

                        default:
                            return;
                    }
                    //Create notification 
                    if (Build.VERSION.SdkInt >= (BuildVersionCodes)26)
                    {
                        // OneShot lets the pending intent be sent only once, and AutoCancel
                        // removes the notification when it is tapped.
                        PendingIntent pendingIntent = PendingIntent.GetActivity(this, NOTIFICATION_ID, intent, PendingIntentFlags.OneShot);
                        NotificationCompat.Builder builder = new NotificationCompat.Builder(this, CHANNEL_ID)
                            .SetSmallIcon(Resource.Drawable.notification_icon)
                            .SetContentTitle(notif.Title)
                            .SetContentText(notif.Body)
                            .SetAutoCancel(true)
                            .SetContentIntent(pendingIntent);
                        var notificationManager = NotificationManagerCompat.From(this);
                        notificationManager.Notify(NOTIFICATION_ID, builder.Build());
                    }
                    else
                    {
                        // Below API 26, the default notification ringtone is set on the
                        // notification itself. Id 0 is used, so a newer message replaces the one
                        // still showing.
                        PendingIntent pendingIntent = PendingIntent.GetActivity(this, 0, intent, PendingIntentFlags.OneShot);
                        Notification.Builder notificationBuilder = new Notification.Builder(this)
                            .SetSmallIcon(Resource.Drawable.notification_icon)
                            .SetContentTitle(notif.Title)
                            .SetContentText(notif.Body)
                            .SetAutoCancel(true)
                            .SetSound(RingtoneManager.GetDefaultUri(RingtoneType.Notification))
                            .SetContentIntent(pendingIntent);

                        var notificationManager = (NotificationManager)GetSystemService(Context.NotificationService);
                        notificationManager.Notify(0, notificationBuilder.Build());
                    }
                }
            }
            else//Not login
            {
                LuanchNewActivityNotification(message);
            }
        }

        // Posts a notification whose tap opens QuickSplashActivity, for messages without
        // action-specific handling. Below API 26 it is posted only when both title and body are
        // non-empty; on API 26 and later it is posted regardless.
        void LuanchNewActivityNotification(RemoteMessage message)
        {
            RemoteMessage.Notification notif = message.GetNotification();
            if (Build.VERSION.SdkInt < (BuildVersionCodes)26)
            {
                if (!string.IsNullOrEmpty(notif.Title) && !string.IsNullOrEmpty(notif.Body))
                {
                    Intent intent = new Intent(this, typeof(QuickSplashActivity));//QuickSplashActivity
                    // ClearTop removes any activities above an existing QuickSplashActivity in the
                    // task when it is launched.
                    intent.AddFlags(ActivityFlags.ClearTop);
                    PendingIntent pendingIntent = PendingIntent.GetActivity(this, 0, intent, PendingIntentFlags.OneShot);
                    Notification.Builder notificationBuilder = new Notification.Builder(this)
                        .SetSmallIcon(Resource.Drawable.notification_icon)
                        .SetContentTitle(notif.Title)
                        .SetContentText(notif.Body)
                        .SetAutoCancel(true)
                        .SetSound(RingtoneManager.GetDefaultUri(RingtoneType.Notification))
                        .SetContentIntent(pendingIntent);

                    var notificationManager = (NotificationManager)GetSystemService(Context.NotificationService);
                    notificationManager.Notify(0, notificationBuilder.Build());
                }
            }
            else
            {
                //Create notification 
                Intent intent = new Intent(this, typeof(QuickSplashActivity));
                intent.AddFlags(ActivityFlags.ClearTop);
                // Uses NOTIFICATION_ID like the action notifications, so on API 26 and later this
                // replaces any action notification still showing.
                PendingIntent pendingIntent = PendingIntent.GetActivity(this, NOTIFICATION_ID, intent, PendingIntentFlags.OneShot);
                NotificationCompat.Builder builder = new NotificationCompat.Builder(this, CHANNEL_ID)
                    .SetSmallIcon(Resource.Drawable.notification_icon)
                    .SetContentTitle(notif.Title)
                    .SetContentText(notif.Body)
                    .SetAutoCancel(true)
                    .SetContentIntent(pendingIntent);
                var notificationManager = NotificationManagerCompat.From(this);
                notificationManager.Notify(NOTIFICATION_ID, builder.Build());
            }
        }

    }
}
