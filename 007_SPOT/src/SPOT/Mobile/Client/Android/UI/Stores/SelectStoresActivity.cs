/*
 * Defines a screen for picking a store, with helpers for calling it. Open starts the screen for a
 * result and passes the current store ID in the StoreIdExt extra. GetSelectStoreModel reads the
 * chosen store back from the result Intent, where it is stored as JSON under StoreExt. OnCreate
 * sets the title and back behaviour, inflates the layout, shows a back icon in the action bar and
 * applies the configured background image.
 */
using System;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Route;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.AppFramework;
using Newtonsoft.Json;

namespace SPOT.Mobile.Client.Android.UI.Stores
{
    [Activity(Label = "SelectStoresActivity")]
    public class SelectStoresActivity : AuthorizeActivity
    {
        /// <summary>
        /// Shape of the JSON carried in the StoreExt result extra.
        /// </summary>
        public class SelectedStoreModel
        {
            public Guid StoreId { get; set; }
            public string StoreName { get; set; }
        }

        public const string StoreIdExt = "StoreIdExt";
        public const string StoreExt = "StoreExt";

        public static void Open(Activity activity, int requestCode, string storeId)
        {
            var newIntent = new Intent(activity, typeof(SelectStoresActivity));
            newIntent.PutExtra(StoreIdExt, storeId);
            activity.StartActivityForResult(newIntent, requestCode);
        }

        public static SelectedStoreModel GetSelectStoreModel(Intent data)
        {
            // Expects the result Intent to carry the StoreExt extra as JSON that matches
            // SelectedStoreModel.
            return JsonConvert.DeserializeObject<SelectedStoreModel>(data.GetStringExtra(StoreExt));
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Stores.ViewTitle.Value;

            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.select_stores_activity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(
                (RelativeLayout)FindViewById(Resource.Id.activityMasterRelativeLayout),
                Settings.Views.General.BackgroundImage);
        }
    }
}
