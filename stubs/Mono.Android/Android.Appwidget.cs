// Stand-in for Mono.Android's Android.Appwidget types and Android.Widget.RemoteViews: the app's home-screen widget. The
// stand-in device has one instance of the app's widget provider placed on its home screen; AppWidgetManager keeps the
// RemoteViews the app gives it in Device.Widgets, and the person taps the widget's views with "widget tap ID".
using System;
using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.Appwidget;
using Android.Content;
using Android.Graphics;
using Android.OS;
using Android.Views;
using Android.Widget;

namespace Android.Appwidget
{
    public class AppWidgetProvider : BroadcastReceiver
    {
        // An update request goes to OnUpdate with the ids of the widgets to update.
        public override void OnReceive(Context context, Intent intent)
        {
            if (intent.Action == AppWidgetManager.ActionAppwidgetUpdate && intent.Extras?.GetIntArray(AppWidgetManager.ExtraAppwidgetIds) is int[] ids && ids.Length > 0)
            {
                OnUpdate(context, AppWidgetManager.GetInstance(context), ids);
            }
        }

        public virtual void OnUpdate(Context context, AppWidgetManager appWidgetManager, int[] appWidgetIds)
        {
        }
    }

    public class AppWidgetManager : Java.Lang.Object
    {
        public const string ActionAppwidgetUpdate = "android.appwidget.action.APPWIDGET_UPDATE";
        public const string ExtraAppwidgetIds = "appWidgetIds";

        AppWidgetManager()
        {
        }

        public static AppWidgetManager GetInstance(Context context) => new AppWidgetManager();

        // The views of every widget the provider has on the home screen.
        public void UpdateAppWidget(ComponentName provider, RemoteViews views) => AndroidDevice.Device.System.ShowWidget(provider.ClassName, views);
    }
}

namespace Android.Widget
{
    // A widget's views as the app describes them: its layout, and per view id the text, colour, visibility and click intent set.
    public class RemoteViews : Java.Lang.Object, IParcelable
    {
        readonly Dictionary<int, (string text, Color? color, ViewStates? visibility, PendingIntent click)> views = new Dictionary<int, (string, Color?, ViewStates?, PendingIntent)>();

        public RemoteViews(string packageName, int layoutId)
        {
            Package = packageName;
            LayoutId = layoutId;
        }

        public string Package { get; }
        public int LayoutId { get; }

        public void SetTextViewText(int viewId, string text) => views[viewId] = views.GetValueOrDefault(viewId) with { text = text };
        public void SetTextColor(int viewId, Color color) => views[viewId] = views.GetValueOrDefault(viewId) with { color = color };
        public void SetViewVisibility(int viewId, ViewStates visibility) => views[viewId] = views.GetValueOrDefault(viewId) with { visibility = visibility };
        public void SetOnClickPendingIntent(int viewId, PendingIntent pendingIntent) => views[viewId] = views.GetValueOrDefault(viewId) with { click = pendingIntent };

        // The widget as the home screen shows it: the layout inflated, what was set applied, a click sending its intent.
        public View Apply(Context context, ViewGroup parent)
        {
            var root = LayoutInflater.From(context).Inflate(LayoutId, parent, false);
            foreach (var (id, set) in views)
            {
                var view = root.FindViewById(id);
                if (view == null)
                {
                    continue;
                }
                if (set.text != null && view is TextView text)
                {
                    text.Text = set.text;
                }
                if (set.color is Color color && view is TextView colored)
                {
                    colored.SetTextColor(color);
                }
                if (set.visibility is ViewStates visibility)
                {
                    view.Visibility = visibility;
                }
                if (set.click != null)
                {
                    view.Click += (s, e) => set.click.Send();
                }
            }
            return root;
        }
    }
}

namespace AndroidDevice
{
    public sealed partial class Device
    {
        // The id of the app's widget on the home screen.
        const int WidgetId = 1;

        internal void ShowWidget(string provider, RemoteViews views)
        {
            Widgets[provider] = views;
            if (Package != null)
            {
                news.Add("Widget: " + string.Join(" | ", WidgetViews(views).Select(v => Package.GetName(v.Id) + (v is TextView t ? " \"" + t.Text + "\"" : ""))));
            }
        }

        // The views of the widget a person can see and tap.
        IEnumerable<View> WidgetViews(RemoteViews views) =>
            views.Apply(Application.Context, null).Descendants().Where(v => v.Id != -1 && Shown(v));

        static bool Shown(View view) => view.Visibility == ViewStates.Visible && (view.Parent is not View parent || Shown(parent));

        // The home screen asks the app's widget provider to update its widget.
        public void UpdateWidget()
        {
            var provider = Package.WidgetProvider ?? throw new ArgumentException("The app has no home-screen widget");
            Run(() => Application.Context.SendBroadcast(new Intent(AppWidgetManager.ActionAppwidgetUpdate)
                .SetComponent(new ComponentName(Application.Context, provider)).PutExtra(AppWidgetManager.ExtraAppwidgetIds, new[] { WidgetId })));
            Settle();
        }

        // A tap on a view of the widget: the intent the app set for its click is sent.
        public void TapWidget(string idName)
        {
            var provider = Package.WidgetProvider?.FullName;
            if (provider == null || !Widgets.TryGetValue(provider, out var value) || value is not RemoteViews views)
            {
                throw new ArgumentException("The widget shows nothing yet");
            }
            Run(() =>
            {
                var view = WidgetViews(views).FirstOrDefault(v => Package.GetName(v.Id) == idName) ?? throw new ArgumentException("No view '" + idName + "' on the widget");
                view.PerformClick();
            });
            Settle();
        }
    }
}
