/*
 * Shows the referral screen shell: the title comes from the referral view settings and is set
 * before base.OnCreate runs. The layout is then inflated, the shared background image is applied
 * to the root widget, and the action bar is set up with a back icon.
 */
using Android.App;
using Android.OS;
using Android.Widget;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Helper;

namespace SPOT.Mobile.Client.Android.UI.FreeCleaning
{
    [Activity(Theme = "@style/MyThemeNoTitle", Label = "FreeCleaningActivity")]
    public class FreeCleaningActivity : AuthorizeActivity
    {
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Referral.ViewTitle.Value;
            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.FreeCleaningActivityLayout);

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.spot_widget_id), Settings.Views.General.BackgroundImage);

            LeftIcon = LeftIconType.Back;
            SetActionBar();
        }
    }
}
