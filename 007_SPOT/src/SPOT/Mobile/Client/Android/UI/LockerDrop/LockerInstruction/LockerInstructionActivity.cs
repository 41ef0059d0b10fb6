/*
 * Shows the locker instruction screen and carries data in and out of it through intents.
 * CreateIntent packs a drop-off model into the "LockerExt" extra as JSON. OnCreate builds the
 * screen with a back icon and the configured background. GetResult lets the calling screen read a
 * LockerUnit back from the same extra key. CloseAfterConfirm returns the user to the home screen.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Android.Code.Extension;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.LockerInstruction
{
    /// <summary>
    /// Locker instruction activity.
    /// </summary>
    [Activity(Label = "LockerInstructionActivity")]
    public class LockerInstructionActivity: AuthorizeActivity
    {
        /// <summary>
        /// Locker ext const.
        /// </summary>
        public const string LockerExt = "LockerExt";

        /// <summary>
        /// Creates the intent.
        /// </summary>
        /// <returns>The intent.</returns>
        /// <param name="context">Context.</param>
        /// <param name="model">Model.</param>
        public static Intent CreateIntent(Context context, LockerDropOffModel model)
        {
            // The model is serialized to a JSON string so it can travel as a plain string extra;
            // whoever reads it must use the LockerExt key.
            Intent intent = new Intent(context, typeof(LockerInstructionActivity));
            intent.PutExtra(LockerExt, JsonConvert.SerializeObject(model));
            return intent;
        }

        /// <summary>
        /// Raises the create event.
        /// </summary>
        /// <param name="savedInstanceState">Saved instance state.</param>
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.LockerDropOff.LockerConfirmViewTitle.Value;
            
            base.OnCreate(savedInstanceState);

            IsReturnBack = true;

            // The layout must be set before the lookup of relLayoutContent below, or FindViewById
            // would return null.
            SetContentView(Resource.Layout.activity_locker_instruction);

            LeftIcon = LeftIconType.Back;

            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.relLayoutContent),
                Settings.Views.General.BackgroundImage);
        }

        /// <summary>
        /// Gets the result.
        /// </summary>
        /// <returns>The result.</returns>
        /// <param name="requestCode">Request code.</param>
        /// <param name="resultCode">Result code.</param>
        /// <param name="data">Data.</param>
        public static LockerUnit GetResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            // Returns null unless the result is Ok, an intent came back and the extra is
            // non-empty. For example, backing out of the screen gives Canceled, so null.
            if (resultCode == Result.Ok && data != null && !string.IsNullOrEmpty(data.GetStringExtra(LockerExt)))
            {
                // The extra under the shared LockerExt key is parsed as a LockerUnit.
                return JsonConvert.DeserializeObject<LockerUnit>(data.GetStringExtra(LockerExt));
            }

            return null;
        }

        /// <summary>
        /// Closes the after confirm.
        /// </summary>
        public void CloseAfterConfirm()
        {
            var intent = new Intent(this, typeof(HomeActivity));
            // ClearTop makes Android finish any activities above an existing HomeActivity in the
            // stack, so home is not stacked twice.
            intent.AddFlags(ActivityFlags.ClearTop);
            StartActivity(intent);
            // This screen is then closed so it is not left behind the home screen.
            this.Finish();
        }
    }
}
