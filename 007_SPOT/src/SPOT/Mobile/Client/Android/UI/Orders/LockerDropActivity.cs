/*
 * Hosts the locker drop-off screen as a child activity. Callers launch it with Open, which writes
 * a LockerDropOffModel as JSON into the intent, and later pass their activity-result arguments to
 * GetResult, which reads a model back from the returned intent. OnCreate builds the layout and the
 * back-arrow action bar, and permission results are passed on to the fragment placed in the
 * layout.
 */
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Runtime;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.LockerDrop;
using Newtonsoft.Json;

namespace SPOT.Mobile.Client.Android.UI.Orders
{
    [Activity(Label = "LockerDropActivity")]
    public class LockerDropActivity : AuthorizeActivity
    {
        /// <summary>
        /// Request code that ties Open to GetResult, so GetResult ignores results that belong to
        /// other requests.
        /// </summary>
        const int ResultCode = 2;

        public static void Open(Activity activity, LockerDropOffModel model)
        {
            var intent = new Intent(activity, typeof(LockerDropActivity));
            intent.PutExtra("LockerDropOffModel", JsonConvert.SerializeObject(model));
            activity.StartActivityForResult(intent, ResultCode);
        }

        public static LockerDropOffModel GetResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            // Returns null for other request codes, cancelled results or no data; the key from
            // nameof is the same "LockerDropOffModel" text that Open writes.
            if (requestCode == ResultCode && resultCode == Result.Ok && data != null)
            {
                return JsonConvert.DeserializeObject<LockerDropOffModel>(data.GetStringExtra(nameof(LockerDropOffModel)));
            }
            return null;
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.LockerDropOff.ViewTitle;
            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.LockerDropActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.ContentView), Settings.Views.General.BackgroundImage);
        }

        public override void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
            base.OnRequestPermissionsResult(requestCode, permissions, grantResults);

            // Permission callbacks reach the activity, so they are handed on to the drop-off
            // fragment declared in the layout.
            var locker = FragmentManager.FindFragmentById(Resource.Id.LockerDropOff);
            locker.OnRequestPermissionsResult(requestCode, permissions, grantResults);
        }
    }
}
