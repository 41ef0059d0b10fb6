/*
 * Hosts the fragment that shows a single gift card. OnCreate sets the title, layout, action bar
 * and background, then reads the card that was passed as JSON in the starting Intent and hands it
 * to the fragment declared in the layout. SetModelToIntent and GetModelFromIntent share one extra
 * key, so a caller such as GiftCardsFragment builds the Intent with SetModelToIntent.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using System;

namespace SPOT.Mobile.Client.Android.UI.GiftCards
{
    [Activity(Label = "GiftCardDetailsActivity")]
    public class GiftCardDetailsActivity : BaseAppCompatActivity
    {
        private GiftCardDetailsFragment _giftCardDetailsFragment;
        private static string GiftCardDetailsArgs = nameof(GiftCardDetailsArgs);

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.GiftCards.ViewTitle.Value;

            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.GiftCardsDetailsActivity);

            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            // The fragment comes from the layout set above, so this lookup needs SetContentView to
            // have run first.
            _giftCardDetailsFragment = (GiftCardDetailsFragment)FragmentManager.FindFragmentById(Resource.Id.giftCardDetailsFragment);
            Core.UI.GiftCard.Models.GiftCardModel giftCardModel = GetModelFromIntent(Intent);
            _giftCardDetailsFragment.SetModel(giftCardModel);
        }

        public static Core.UI.GiftCard.Models.GiftCardModel GetModelFromIntent(Intent intent)
        {
            string modelJson = intent.GetStringExtra(GiftCardDetailsArgs);
            // A missing or blank extra yields null instead of a deserialization error.
            return (!string.IsNullOrWhiteSpace(modelJson)) ? JsonConvert.DeserializeObject<Core.UI.GiftCard.Models.GiftCardModel>(modelJson) : null;
        }

        public static void SetModelToIntent(Intent intent, Core.UI.GiftCard.Models.GiftCardModel giftCard)
        {
            string modelJson = JsonConvert.SerializeObject(giftCard);
            if (giftCard != null)
            {
                intent.PutExtra(GiftCardDetailsArgs, modelJson);
            }
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            DoBack();
        }

        private void DoBack()
        {
            Intent intent = new Intent();
            // Going back reports Ok with an empty Intent, so no card data is returned to the
            // caller.
            SetResult(Result.Ok, intent);
            Finish();
        }
    }
}
