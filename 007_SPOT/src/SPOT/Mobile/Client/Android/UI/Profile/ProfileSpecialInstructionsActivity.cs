using Android.App;
using Android.Content;
using Android.OS;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Profile.Model;

namespace SPOT.Mobile.Client.Android.UI.Profile
{
    [Activity(Label = "ProfileSpecialInstructionsActivity")]
    public class ProfileSpecialInstructionsActivity : AuthorizeActivity
    {
        private static readonly string SpecialInstructionArgs = "SpecialInstructionArgs";

        public static void SetSpecialInstructionToIntent(Intent intent, ProfileSpecialInstructionsModel model)
        {
            intent.PutExtra(SpecialInstructionArgs, JsonConvert.SerializeObject(model));
        }

        public static ProfileSpecialInstructionsModel GeSpecialInstructioModelFromIntent(Intent intent)
        {
            string modelJson = intent?.GetStringExtra(SpecialInstructionArgs);
            return !string.IsNullOrWhiteSpace(modelJson) ? JsonConvert.DeserializeObject<ProfileSpecialInstructionsModel>(modelJson) : null;
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Profile.SpecialInstructionsCaption.Value;
            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.ProfileSpecialInstructionsActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            var fragment = (ProfileSpecialInstructionsFragment)FragmentManager.FindFragmentById(Resource.Id.profileSpecialInstructionsFragment);
            fragment.SetModel(GeSpecialInstructioModelFromIntent(Intent));
            fragment.OnSave += (sender, args) =>
            {
                var data = new Intent();
                SetSpecialInstructionToIntent(data, fragment.GetModel());
                SetResult(Result.Ok, data);
                Finish();
            };
        }
    }
}
