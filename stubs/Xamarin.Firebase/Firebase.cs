// Stand-in for Firebase Cloud Messaging and Instance ID as Xamarin binds them (Xamarin.Firebase.Messaging, .Iid, .Common:
// Firebase.Messaging, Firebase.Iid, Firebase.Provider). A push reaches the app's messaging service as a started service
// intent (the device's Push sends it), or the tray while the app is not in front; the instance token is made once per
// install and kept in the device's data folder.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using Android.App;
using Android.Content;
using Android.OS;

namespace Firebase.Messaging
{
    public class FirebaseMessagingService : Service
    {
        internal const string ActionMessagingEvent = "com.google.firebase.MESSAGING_EVENT";

        public virtual void OnMessageReceived(RemoteMessage message)
        {
        }

        // The push arrives as the messaging event's extras; a plain start of the service receives nothing. A message with a
        // notification part that comes while no activity of the app is in front goes to the tray, as Firebase puts it there:
        // its tap opens the launcher activity with the message's data as extras.
        public override StartCommandResult OnStartCommand(Intent intent, StartCommandFlags flags, int startId)
        {
            if (intent?.Action != ActionMessagingEvent)
            {
                return StartCommandResult.NotSticky;
            }
            var message = new RemoteMessage(intent.Extras ?? new Bundle());
            var device = AndroidDevice.Device.Current;
            if (message.GetNotification() == null || device == null || (device.Top != null && !device.AtHome))
            {
                OnMessageReceived(message);
                return StartCommandResult.NotSticky;
            }
            var launch = new Intent(this, device.Package.LauncherType).AddFlags(ActivityFlags.ClearTop);
            foreach (var data in message.Data)
            {
                launch.PutExtra(data.Key, data.Value);
            }
            ((NotificationManager)GetSystemService(NotificationService)).Notify("FCM-Notification:" + startId, 0, new Notification.Builder(this)
                .SetContentTitle(message.GetNotification().Title).SetContentText(message.GetNotification().Body).SetAutoCancel(true)
                .SetContentIntent(PendingIntent.GetActivity(this, 0, launch, PendingIntentFlags.OneShot)).Build());
            return StartCommandResult.NotSticky;
        }
    }

    public class RemoteMessage : Java.Lang.Object
    {
        const string TitleKey = "gcm.notification.title";
        const string BodyKey = "gcm.notification.body";
        readonly Notification notification;

        // The extras "gcm.notification.title" and "gcm.notification.body" are the notification part; every other extra is data.
        public RemoteMessage(Bundle extras)
        {
            Data = extras.KeySet().Where(k => k != TitleKey && k != BodyKey).ToDictionary(k => k, k => extras.Get(k)?.ToString());
            if (extras.ContainsKey(TitleKey) || extras.ContainsKey(BodyKey))
            {
                notification = new Notification(extras.GetString(TitleKey), extras.GetString(BodyKey));
            }
        }

        public IDictionary<string, string> Data { get; }

        // Null for a data-only message.
        public Notification GetNotification() => notification;

        public class Notification : Java.Lang.Object
        {
            internal Notification(string title, string body)
            {
                Title = title;
                Body = body;
            }

            public string Title { get; }
            public string Body { get; }
        }
    }
}

namespace Firebase.Iid
{
    public class FirebaseInstanceId : Java.Lang.Object
    {
        const string FileName = "firebase_instance_id_token";

        FirebaseInstanceId()
        {
        }

        public static FirebaseInstanceId Instance { get; } = new FirebaseInstanceId();

        // The token of this install of the app: made at the first ask, then read back from the device's data folder.
        // Null with no device (nothing is installed).
        public string Token
        {
            get
            {
                var data = AndroidDevice.Device.Current?.DataDirectory;
                if (data == null)
                {
                    return null;
                }
                lock (this)
                {
                    var path = Path.Combine(data, FileName);
                    if (!File.Exists(path))
                    {
                        File.WriteAllText(path, Random(8) + ":" + Random(96));
                    }
                    return File.ReadAllText(path);
                }
            }
        }

        static string Random(int bytes) => Convert.ToBase64String(RandomNumberGenerator.GetBytes(bytes)).TrimEnd('=').Replace('+', '-').Replace('/', '_');
    }

    public class FirebaseInstanceIdService : Service
    {
    }

    // Hands the messages that reach the app to its messaging service.
    public class FirebaseInstanceIdReceiver : BroadcastReceiver
    {
        public override void OnReceive(Context context, Intent intent) =>
            context.StartService(new Intent(intent).SetAction(Firebase.Messaging.FirebaseMessagingService.ActionMessagingEvent));
    }
}

namespace Firebase.Provider
{
    // Firebase starts itself from this provider on a device; the stand-in needs no start.
    public class FirebaseInitProvider : Java.Lang.Object
    {
    }
}
