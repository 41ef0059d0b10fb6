using System;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder
{
    /// <summary>
    /// Locker order activity.
    /// </summary>
    [Activity(Label = "LockerOrderActivity", LaunchMode = LaunchMode.SingleTop)]
    public class LockerOrderActivity: AuthorizeActivity
    {
        /// <summary>
        /// Locker ext const.
        /// </summary>
        public const string LockerExt = "LockerExt";

        public const int notificationId = 0;
        /// <summary>
        /// Raises the create event.
        /// </summary>
        /// <param name="savedInstanceState">Saved instance state.</param>
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.LockerDropOff.ViewTitle.Value;

            base.OnCreate(savedInstanceState);

            IsReturnBack = true;

            SetContentView(Resource.Layout.activity_locker_order);

            LeftIcon = LeftIconType.Back;

            SetActionBar();

            SetupToolbarRightButtom();
        }

        /// <summary>
        /// Raises the activity result event.
        /// </summary>
        /// <param name="requestCode">Request code.</param>
        /// <param name="resultCode">Result code.</param>
        /// <param name="data">Data.</param>
        protected override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);

            (FragmentManager.FindFragmentById(Resource.Id.over_all_container) as LockerOrderFragment)?.OnActivityResult(requestCode, resultCode, data);
        }

        /// <summary>
        /// Raises the request permissions result event.
        /// </summary>
        /// <param name="requestCode">Request code.</param>
        /// <param name="permissions">Permissions.</param>
        /// <param name="grantResults">Grant results.</param>
        public override void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
            (FragmentManager.FindFragmentById(Resource.Id.over_all_container) as LockerOrderFragment)?.OnRequestPermissionsResult(requestCode, permissions, grantResults);
        }

        /// <summary>
        /// Raises the button right on click event.
        /// </summary>
        /// <param name="sender">Sender.</param>
        /// <param name="eventArgs">Event arguments.</param>
        protected override void BtnRightOnClick(object sender, EventArgs eventArgs)
        {
            (FragmentManager.FindFragmentById(Resource.Id.over_all_container) as LockerOrderFragment)
                ?.ShowInstructions();
        }

        /// <summary>
        /// Setups the toolbar right buttom.
        /// </summary>
        public void SetupToolbarRightButtom()
        {
            if ((!string.IsNullOrEmpty(Settings.Views.LockerDropOff.HelpContentLink.Value) || !string.IsNullOrEmpty(Settings.Views.LockerDropOff.HelpContentBody.Value))
                && !SharedHelper.IsShowLockerInstructions(this))
            {
                this.SetRightButtonBackground(Settings.Views.LockerDropOff.LockerBankInfoIcon.BitmapWithTint(
                    Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor.Color()));
            }
            else
            {
                HideRightButton();
            }

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.relLayoutContent),
                Settings.Views.General.BackgroundImage);
        }
    }
}
