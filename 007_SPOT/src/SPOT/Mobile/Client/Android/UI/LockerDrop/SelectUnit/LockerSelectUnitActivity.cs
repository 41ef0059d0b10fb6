/*
 * Hosts the locker unit selection screen. A caller builds the launch intent with CreateIntent,
 * which stores the drop-off model as JSON under the LockerUnits key, and the hosted fragment reads
 * the model back from that key. OnCreate sets the title, back navigation and layout, then
 * configures the right toolbar button and the header background. Activity results are passed on to
 * the fragment in the container, and GetResult turns a result intent into a LockerUnit.
 */
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Runtime;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit
{
    [Activity(Label = "LockerSelectUnitActivity", LaunchMode = LaunchMode.SingleTop)]
    public class LockerSelectUnitActivity : AuthorizeActivity
    {
        /// <summary>
        /// Intent extra key used both for the JSON model written by CreateIntent and for the JSON
        /// unit read by GetResult.
        /// </summary>
        public const string LockerUnits = "LockerUnits";

        public static Intent CreateIntent(Context context, LockerDropOffModel model)
        {
            Intent intent = new Intent(context, typeof(LockerSelectUnitActivity));
            intent.PutExtra(LockerUnits, JsonConvert.SerializeObject(model));
            return intent;
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.LockerDropOff.ViewTitle.Value;

            base.OnCreate(savedInstanceState);
            IsReturnBack = true;
            SetContentView(Resource.Layout.locker_select_unit_activity_layout);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            SetupToolbarRightButtom();
        }

        protected override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            // The cast goes through object so the as conversion compiles whatever the declared
            // fragment type is; if the container holds no LockerSelectUnitFragment, the
            // null-conditional call is skipped.
            base.OnActivityResult(requestCode, resultCode, data);
            ((object)FragmentManager.FindFragmentById(Resource.Id.fragment_container) as LockerSelectUnitFragment)?.OnActivityResult(requestCode, resultCode, data);
        }

        /// <summary>
        /// Returns null unless the result is Ok and an intent is present; requestCode is not
        /// checked, so callers must match it themselves.
        /// </summary>
        public static LockerUnit GetResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            if (resultCode == Result.Ok && data != null)
            {
                return JsonConvert.DeserializeObject<LockerUnit>(data.GetStringExtra(LockerUnits));
            }
            return null;
        }
        public void SetupToolbarRightButtom()
        {
            //set icon in the I button also
            if (!string.IsNullOrEmpty(Settings.Views.LockerDropOff.HelpContentLink.Value) || !string.IsNullOrEmpty(Settings.Views.LockerDropOff.HelpContentBody.Value))
            {
                // The info button is shown only when help content exists and
                // IsShowLockerInstructions returns false; every other case hides it.
                if (!this.IsShowLockerInstructions())
                {
                    //show the InstructionsButton if the user has seen the Instructions before 
                    //or if one of the two BodyText properties has a value.
                    SetRightButtonBackground(Settings.Views.LockerDropOff.LockerBankInfoIcon.BitmapWithTint(Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor.Color()));
                }
                else
                {
                    HideRightButton();
                }
            }
            else
            {
                HideRightButton();
            }

            //header background image
            FindViewById<RelativeLayout>(Resource.Id.rlSelectUnittMain).SetFrameworkImage(Settings.Views.General.BackgroundImage);
        }
    }
}
