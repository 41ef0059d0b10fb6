/*
 * Shows the on-my-way screen, which hosts a fragment, and passes that fragment an optional store
 * id taken from the launching intent. If the app settings are not yet loaded, the activity reloads
 * them through AndroidApp.GetApp before it builds any UI, and it closes itself if that fails.
 * Callers put the store id into the intent with SetStoreIdToIntent, and OnCreate reads it back
 * under the same extra key.
 */
using System;

using Android.App;
using Android.Content;
using Android.OS;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Home;

namespace SPOT.Mobile.Client.Android.UI.OnMyWay
{
    [Activity(Label = "OnMyWayActivity")]
    public class OnMyWayActivity : AuthorizeActivity
    {
        protected override async void OnCreate(Bundle savedInstanceState)
        {
            // Saved state is passed on only when settings already exist, so a screen recreated
            // without settings is built fresh rather than restored.
            base.OnCreate(Settings == null ? null : savedInstanceState);

            if (Settings == null)
            {
                if (!await AndroidApp.GetApp())
                {
                    Finish();
                    return;
                }
            }

            this.Title = Settings.Views.OnMyWay.ViewTitle.Value;

            LeftIcon = LeftIconType.Back;

            SetContentView(Resource.Layout.OnMyWayActivity);

            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<global::Android.Widget.RelativeLayout>(Resource.Id.relativeLayoutOnMyWay), Settings.Views.General.BackgroundImage);

            _onMyWay = (OnMyWayFragment)FragmentManager.FindFragmentById(Resource.Id.fragmentOnMyWay);

            string storeId = GetStoreIdFromIntent(Intent);

            if (!string.IsNullOrWhiteSpace(storeId))
            {
                // The extra must be a valid GUID string, or the Guid constructor throws; null or
                // blank ids are skipped above.
                _onMyWay.SetStoreId(new Guid(storeId));
            }

        }

        private OnMyWayFragment _onMyWay;

        public static void SetStoreIdToIntent(Intent intent, string storeId)
        {
            intent.PutExtra(_storeIdArgs, storeId);
        }

        public static string GetStoreIdFromIntent(Intent intent)
        {
            return intent.GetStringExtra(_storeIdArgs);
        }

        static readonly string _storeIdArgs = "_storeIdArgs";
    }
}
