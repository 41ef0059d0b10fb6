/*
 * Home-screen widget provider for pickup actions. OnUpdate draws a small placeholder with an Open
 * button and starts PickupService, which later replaces it with the real layout. OnReceive turns
 * the action strings broadcast by the widget buttons into the matching activity. Update triggers a
 * redraw by broadcasting the standard widget update action to this receiver.
 */
using Android.App;
using Android.Appwidget;
using Android.Content;
using Android.Graphics;
using Android.Widget;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.UI.LockerDrop;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Android.UI.OnMyWay;
using SPOT.Mobile.Client.Android.UI.Route;
namespace SPOT.Mobile.Client.Android.UI.AppWidget.Pickup
{
    [BroadcastReceiver(Label = "@string/pickup_widget_name")]
    [IntentFilter(new string[] { "android.appwidget.action.APPWIDGET_UPDATE", "spot.mobile.client.android.ui.appwidget.ACTION_WIDGET_RECEIVER", "spot.mobile.client.android.ui.appwidget.ACTION_WIDGET_ONMYWAY" })]
    [MetaData("android.appwidget.provider", Resource = "@xml/pickup_widget")]
    public class PickupWidget : AppWidgetProvider
    {
        // Action strings put on the button intents by PickupService and compared in OnReceive.
        // ActionWidgeNoAvailable matches no branch there, so the placeholder's Open button starts
        // no activity.
        public static string ActionWidgetReceiver = "ActionReceiverWidget";
        public static string ActionWidgetLcokerDropOff = "ActionReceiverLockerDropOff";
        public static string ActionWidgetOnmyway = "ActionReceiverOnMyWay";
        public static string ActionWidgetLogin = "ActionReceiverLogin";
        public static string ActionWidgeNoAvailable = "ActionReceiverNoAvailable";

        private static AppSettings Settings => AndroidApp.Settings;

        public override void OnUpdate(Context context, AppWidgetManager appWidgetManager, int[] appWidgetIds)
        {
            RemoteViews remoteViews = new RemoteViews(context.PackageName, Resource.Layout.pickup_widget_0x2);
            remoteViews.SetTextViewText(Resource.Id.widget_open_btn, "Open");
            remoteViews.SetTextColor(Resource.Id.widget_open_btn,
                new Color(Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor.Value));

            Intent intent = new Intent(context, typeof(PickupWidget));
            intent.SetAction(PickupWidget.ActionWidgeNoAvailable);
            PendingIntent pendingIntent = PendingIntent.GetBroadcast(context, 0, intent, 0);
            remoteViews.SetOnClickPendingIntent(Resource.Id.widget_open_btn, pendingIntent);

            // Every update request schedules both jobs again; same-id scheduling replaces pending
            // ones.
            PickupService.StartService(context);
        }

        // If settings are not loaded and GetApp returns false, the method returns before handling
        // the action or calling base.OnReceive.
        public override async void OnReceive(Context context, Intent intent)
        {
            if (Settings == null)
            {
                if (!await AndroidApp.GetApp()) return;
            }

            var action = intent.Action;
            // The action strings differ, so at most one of these independent checks matches.
            if (ActionWidgetReceiver.Equals(action))
            {
                Intent intent2 = new Intent(context, typeof(RoutePickupActivity));
                // NewTask is needed because a broadcast receiver's context has no activity task to
                // start into.
                intent2.SetFlags(ActivityFlags.NewTask);
                context.StartActivity(intent2);
            }
            if (ActionWidgetLcokerDropOff.Equals(action))
            {
                Intent intent2 = new Intent(context, typeof(LockerIdActivity));
                intent2.SetFlags(ActivityFlags.NewTask);
                context.StartActivity(intent2);
            }
            if (ActionWidgetOnmyway.Equals(action))
            {
                Intent intent2 = new Intent(context, typeof(OnMyWayActivity));
                intent2.SetFlags(ActivityFlags.NewTask);
                context.StartActivity(intent2);
            }
            if (ActionWidgetLogin.Equals(action))
            {
                Intent intent2 = new Intent(context, typeof(LoginActivity));
                intent2.SetFlags(ActivityFlags.NewTask);
                context.StartActivity(intent2);
            }

            // The base provider dispatches standard widget broadcasts such as APPWIDGET_UPDATE to
            // OnUpdate.
            base.OnReceive(context, intent);
        }

        public static void Update(Context context)
        {
            Intent intent = new Intent(context, typeof(PickupWidget));
            intent.SetAction("android.appwidget.action.APPWIDGET_UPDATE");
            // The single id is 0, the default int. The "appWidgetIds" extra is what the base
            // provider reads before calling OnUpdate, and OnUpdate here ignores the ids.
            int[] ids = new int[1];
            intent.PutExtra("appWidgetIds", ids);

            context.SendBroadcast(intent);
        }
    }
}
