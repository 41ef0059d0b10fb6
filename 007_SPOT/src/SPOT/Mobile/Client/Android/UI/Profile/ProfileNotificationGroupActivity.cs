using System;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.Profile
{
    [Activity(Label = "ProfileNotificationGroupActivity")]
    public class ProfileNotificationGroupActivity : AuthorizeActivity
    {
        private static readonly string EditModeArgs = "EditModeArgs";
        private ProfileNotificationGroupFragment _fragment;

        public static void SetEditModeToIntent(Intent intent, bool isEditMode)
        {
            intent.PutExtra(EditModeArgs, isEditMode);
        }

        public static bool GetEditModeFromIntent(Intent intent)
        {
            return intent.GetBooleanExtra(EditModeArgs, false);
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Profile.NotificationsCaption.Value;
            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.ProfileNotificationGroupActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();
            if (GetEditModeFromIntent(Intent))
            {
                SetRightButtonBackground(Settings.Views.Profile.ProfileSaveCaption.Value);
            }

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);
            _fragment = (ProfileNotificationGroupFragment)FragmentManager.FindFragmentById(Resource.Id.profileNotificationGroupFragment);
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            Done();
        }

        public override bool OnKeyDown([GeneratedEnum] Keycode keyCode, KeyEvent e)
        {
            if (keyCode == Keycode.Back)
            {
                Done();
                return false;
            }
            return base.OnKeyDown(keyCode, e);
        }

        protected override async void BtnRightOnClick(object sender, EventArgs eventArgs)
        {
            if (await _fragment.OnSaveClick())
            {
                Finish();
            }
        }

        private async void Done()
        {
            if (await _fragment.ConfirmExit() != -1)
            {
                Finish();
            }
        }
    }
}
