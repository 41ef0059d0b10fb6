/*
 * Shows the store list screen. After the usual title, back-button and background setup, it takes a
 * JSON store list from the Intent's "stores" extra and deserializes it into
 * GetStoreListReturnObject. It then hands that list to the StoresFragment in its layout.
 */
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Views;
using Android.Widget;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Java.Lang;
using Newtonsoft.Json;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Stores
{
    [Activity(Label = "StoresActivity")]
    public class StoresActivity : AuthorizeActivity
    {
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Stores.ViewTitle.Value;

            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.stores_activity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(
                (RelativeLayout)FindViewById(Resource.Id.activityMasterRelativeLayout),
                Settings.Views.General.BackgroundImage);
            // The fragment lookup comes after SetContentView, which inflates the layout that holds
            // this fragment ID.
            var fragment = (StoresFragment)FragmentManager.FindFragmentById(Resource.Id.storesFragment1);
            var storeList = JsonConvert.DeserializeObject<GetStoreListReturnObject>(Intent.GetStringExtra("stores"));
            fragment.StoreList = storeList;
        }
    }
}
