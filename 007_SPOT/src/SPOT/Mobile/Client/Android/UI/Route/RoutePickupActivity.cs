/*
 * Hosts the route pickup screen. On creation it makes sure the app settings are loaded, and closes
 * itself if they cannot be. It then titles and lays out the view from those settings. Activity
 * results are passed on to the embedded pickup fragment, and GoBack returns to a given activity by
 * clearing the activities above it.
 */
using Android.App;
using Android.OS;
using Android.Runtime;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using DroidActivity = Android.App.Activity;
using Android.Content;
using System;

namespace SPOT.Mobile.Client.Android.UI.Route
{
    [global::Android.App.Activity(Label = "RoutePickupActivity")]
    [global::Android.App.IntentFilter(new[] { "android.appwidget.action.pikup_request", "spot.mobile.client.android.ui.appwidget.ACTION_WIDGET_RECEIVER" })]
    public class RoutePickupActivity : AuthorizeActivity
    {
        protected override async void OnCreate(Bundle savedInstanceState)
        {
            // Passing null while Settings is missing means nothing from the saved bundle is
            // restored before the settings are loaded just below.
            base.OnCreate(Settings == null ? null : savedInstanceState);

            if (Settings == null)
            {
                // On a false result the activity closes instead of reaching the lines below, which
                // all read Settings.
                if (!await AndroidApp.GetApp())
                {
                    Finish();
                    return;
                }
            }

            Title = Settings.Views.RoutePickup.ViewTitle.Value;
            LeftIcon = LeftIconType.Back;
            SetContentView(Resource.Layout.view_activity_route_pickup);
            SetActionBar();
            FindViewById<RelativeLayout>(Resource.Id.routePickupActivityBackgroundImage).SetFrameworkImage(Settings.Views.General.BackgroundImage);
        }

        protected override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);

            //find the current fragment that is currently being shown.
            RoutePickupFragment fragment = (RoutePickupFragment)FragmentManager.FindFragmentById(Resource.Id.routePickupFragment);
            // If no fragment is attached under that id, the result is dropped.
            if (fragment == null) return;

            fragment.OnActivityResult(requestCode, resultCode, data);
        }

        public void GoBack(Type activity)
        {
            var intent = new Intent(this, activity);
            // ClearTop closes the activities above the target if it is already in the back stack,
            // instead of stacking a new copy on top.
            intent.AddFlags(ActivityFlags.ClearTop);
            StartActivity(intent);
            Finish();
        }
    }
}
