/*
 * Hosts the locker-bank selection layout. Open serializes the drop-off model to JSON under the
 * extra key "LockerDropOffModel" and starts this activity for a result with request code 0, so the
 * receiving side must read and deserialize that key. OnCreate applies the title, layout, back
 * icon, action bar and background from settings. Permission results are passed on to the fragment
 * with id LockerSelectBankFragment1, so that fragment also receives them.
 */
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Runtime;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.SelectBank
{
    [Activity(Label = "LockerSelectBankActivity")]
    public class LockerSelectBankActivity : AuthorizeActivity
    {
        public static void Open(Activity activity, LockerDropOffModel model)
        {
            var intent = new Intent(activity, typeof(LockerSelectBankActivity));
            intent.PutExtra("LockerDropOffModel", JsonConvert.SerializeObject(model));
            // The result comes back to the calling activity with request code 0.
            activity.StartActivityForResult(intent, 0);
        }

        protected override void OnCreate(global::Android.OS.Bundle savedInstanceState)
        {
            Title = Settings.Views.LockerDropOff.ViewTitle.Value;
            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.LockerSelectBankLayout);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            FindViewById<RelativeLayout>(Resource.Id.containerLinearLayout)
                .SetFrameworkImage(Settings.Views.General.BackgroundImage);
        }

        public override void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
            base.OnRequestPermissionsResult(requestCode, permissions, grantResults);
            // Android delivers this callback to the activity, so it is passed to the hosted
            // fragment by hand.
            FragmentManager.FindFragmentById(Resource.Id.LockerSelectBankFragment1).OnRequestPermissionsResult(requestCode, permissions, grantResults);
        }
    }
}
