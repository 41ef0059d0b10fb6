/*
 * Hosts the kiosk screen: the title is set from kiosk settings before base.OnCreate, then it loads
 * its layout, applies the general background image and shows a back icon in the action bar.
 */
using Android.App;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Kiosk
{
    [Activity(Label = "KioskActivity")]
    public class KioskActivity : AuthorizeActivity
    {
        protected override void OnCreate(global::Android.OS.Bundle savedInstanceState)
        {
            Title = BaseAppCompatActivity.Settings.Views.Kiosk.ViewTitle.Value;

            base.OnCreate(savedInstanceState);

            SetContentView(2131427442);

            Code.ResourceHelpers.SetFrameworkImage(FindViewById<global::Android.Widget.RelativeLayout>(2131231105), BaseAppCompatActivity.Settings.Views.General.BackgroundImage);

            LeftIcon = LeftIconType.Back;

            SetActionBar();
        }
    }
}
