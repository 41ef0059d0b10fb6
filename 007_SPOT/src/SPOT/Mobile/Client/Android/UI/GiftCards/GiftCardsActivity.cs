/*
 * Screen that hosts the gift card list. OnCreate sets the title from settings, loads the layout
 * and background image, and sets a back icon before building the action bar.
 */
using Android.App;
using Android.OS;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.GiftCards
{
    [Activity(Label = "GiftCardsActivity")]
    public class GiftCardsActivity : AuthorizeActivity
    {
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.GiftCards.ViewTitle.Value;

            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.GiftCardsActivity);

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            LeftIcon = LeftIconType.Back;

            SetActionBar();
        }
    }
}
