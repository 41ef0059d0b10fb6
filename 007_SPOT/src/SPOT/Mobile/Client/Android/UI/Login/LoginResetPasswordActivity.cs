/*
 * Hosts the reset-password fragment, passes it the email from the intent, and decides where to go
 * afterwards from the NextActivityArg extra. Open sets that extra to HomeActivity, which leads to
 * the main page after a reset or Back. CreateActivityWithEmail sets LoginByEmailActivity, and any
 * other value, including a missing extra, returns to LoginByEmailActivity.
 */
using System;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.Login
{
    [Activity(Label = "LoginResetPassword", ScreenOrientation = global::Android.Content.PM.ScreenOrientation.Portrait, WindowSoftInputMode = SoftInput.StateUnchanged | SoftInput.AdjustResize)]
    public class LoginResetPasswordActivity : BaseAppCompatActivity
    {
        private const string NextActivityArg = "NextActivityArg";
        private const string EmailArgs = "EmailArgs";

        protected override void
            OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Login.ResetPasswordTitle;
            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.activity_login_resetpassword);
            SetActionBar();
            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.image_background), Settings.Views.General.BackgroundImage);

            var email = Intent.GetStringExtra(EmailArgs);
            
            // The layout must contain a LoginResetPasswordFragment with this id; another fragment
            // type fails the cast, and a missing one fails at SetEmail.
            var fragment = (LoginResetPasswordFragment)FragmentManager.FindFragmentById(Resource.Id.fragment_login_resetpassword);
            fragment.SetEmail(email);
            fragment.ResetSuccessful += OnResetPasswordFragmentOnResetSuccessful;
          }

        private void OnResetPasswordFragmentOnResetSuccessful(object sender, EventArgs args)
        {
            // Compares against the type name stored by Open, so only that entry point leads to the
            // main page.
            if (Intent.GetStringExtra(NextActivityArg) == nameof(Home.HomeActivity))
                ShowMainPage();
            else
                GoBackToActivity(typeof(LoginByEmailActivity));
          }

        /// <summary>
        /// Back follows the same routing as a successful reset, after the base handling.
        /// </summary>
        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            base.BtnBackOnClick(sender, eventArgs);

            if (Intent.GetStringExtra(NextActivityArg) == nameof(Home.HomeActivity))
                ShowMainPage();
            else
                GoBackToActivity(typeof(LoginByEmailActivity));
          }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the intent without starting it, and marks it to return to LoginByEmailActivity.
        /// </summary>
        public static Intent CreateActivityWithEmail(Activity activity, string email)
        {
            var returnIntent = new Intent(activity, typeof(LoginResetPasswordActivity));
            returnIntent.PutExtra(EmailArgs, email);
            returnIntent.PutExtra(NextActivityArg, nameof(LoginByEmailActivity));

            return returnIntent;
        }

        /// <summary>
        /// Starts the activity at once, and marks it to continue to the main page afterwards.
        /// </summary>
        public static void Open(Activity activity, string email)
        {
            var intent = new Intent(activity, typeof(LoginResetPasswordActivity));
            intent.PutExtra(EmailArgs, email);
            intent.PutExtra(NextActivityArg, nameof(Home.HomeActivity));
            activity.StartActivity(intent);
          }
    }
}
