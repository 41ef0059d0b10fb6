/*
 * Hosts the help screen. It sets the configured title, loads the help layout, paints the root with
 * the shared background image, and asks for a back icon. LeftIcon is assigned before SetActionBar
 * is called.
 */
using Android.App;
using Android.OS;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Menu;

namespace SPOT.Mobile.Client.Android.UI.Help
{
    [Activity(Label = "HelpActivity", Theme = "@style/MyThemeNoTitle")]
    public class HelpActivity : AuthorizeActivity
    {
        protected override void OnCreate(Bundle savedInstanceState)
        {
            this.Title = Settings.Views.Help.ViewTitle.Value;
            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.ActivityHelp);
            
            var root = this.FindViewById<RelativeLayout>(Resource.Id.root);
            root.SetFrameworkImage(Settings.Views.General.BackgroundImage);

            LeftIcon = LeftIconType.Back;

            SetActionBar();
        }
    }
}
