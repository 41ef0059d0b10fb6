/*
 * Base activity whose back button either closes itself or goes to HomeActivity, depending on the
 * IsReturnBack flag a subclass can set. The left icon is forced to the menu type during creation.
 */
using System;
using Android.App;
using Android.OS;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Services;
using Fragment = Android.Support.V4.App.Fragment;

namespace SPOT.Mobile.Client.Android.UI
{
    [Activity(Label = "AuthorizeActivity")]
    public class AuthorizeActivity : BaseAppCompatActivity
    {
        protected bool IsReturnBack { get; set; }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            // Assigned before base.OnCreate so the value is already in place while the base setup
            // runs.
            LeftIcon = LeftIconType.Menu;

            base.OnCreate(savedInstanceState);
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            // When set, Finish returns the user to whatever activity lies beneath this one instead
            // of HomeActivity.
            if (IsReturnBack)
            {
                Finish();
                return;
            }

            GoBackToActivity(typeof(HomeActivity));
        }
    }
}
