/*
 * Hosts the profile screen: it loads the layout that contains the profile fragment and forwards
 * activity results to that fragment. The back button, the hardware Back key and the fragment's
 * Offline event all go through one confirmation step before closing. The right action-bar button
 * switches the fragment between viewing and editing, and saves on the way out of edit mode.
 */
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Text.Method;
using Android.Text;
using Android.Views.InputMethods;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.AppFramework;
using System;
using System.Diagnostics;
using Android.App;
using Android.Graphics;
using Android.Graphics.Drawables;
using SPOT.Mobile.Client.Android.UI.Widget;
using Android.Support.V4.View;
using Android.Support.V7.Widget;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Android.Code.Extension;
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Common.Extensions;
using static Android.App.ActionBar;

namespace SPOT.Mobile.Client.Android.UI.Profile
{
    /// <summary>
    /// One profile preference row. Values starts as an empty JavaList, and Action is a callback
    /// that receives the model itself.
    /// </summary>
    public class ProfilePreferenceViewModel
    {
        public string Id { get; set; }
        public string Title { get; set; }
        public IList<string> Values { get; set; } = new JavaList<string>();
        public string Value { get; set; }
        public int SelectedValue { get; set; }
        public Action<ProfilePreferenceViewModel> Action { get; set; }
    }

    [Activity(Label = "ProfileActivity")]
    public class ProfileActivity : AuthorizeActivity
    {
        ProfileFragment _profile;
        /// <summary>
        /// Whether the fragment is in edit mode. It starts false, so the first right-button tap
        /// enters editing.
        /// </summary>
        private bool _isEditMode = false;
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Profile.ViewTitle.Value;
            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.profile);
            LeftIcon = LeftIconType.Back;
            SetActionBar();
            SetRightButtonBackground(Settings.Views.Profile.ProfileEditCaption.Value);
            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.layout_Profile), Settings.Views.General.BackgroundImage);
            // The fragment is declared in the layout set just above, so this lookup only works
            // after SetContentView.
            _profile = (ProfileFragment)FragmentManager.FindFragmentById(Resource.Id.ProfileFragment);
            // Going offline leaves through the same confirmation path as the back button.
            _profile.Offline += (sender, args) =>
            {
                Done();
            };
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            Done();
        }

        protected override void OnActivityResult(int requestCode, global::Android.App.Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
            // Forwarded so the fragment can handle the results of activities it started; skipped
            // if the fragment was never found.
            _profile?.OnActivityResult(requestCode, resultCode, data);
        }

        public override bool OnKeyDown([GeneratedEnum] Keycode keyCode, KeyEvent e)
        {
            // Back is handled here instead of by the base class, so leaving always passes through
            // Done's confirmation.
            if (keyCode == Keycode.Back)
            {
                Done();
                return false;
            }
            return base.OnKeyDown(keyCode, e);
        }

        /// <summary>
        /// Asks the fragment whether leaving is allowed. A result of -1 keeps the user on the
        /// screen; any other value closes it. Because this is async void, callers cannot observe
        /// exceptions thrown by ConfirmExit.
        /// </summary>
        async void Done()
        {
            var val = await _profile.ConfirmExit();
            if (val != -1)
            {
                // -1 cast to Result is Android's RESULT_OK, and it is returned to the activity
                // that started this one.
                SetResult(unchecked((global::Android.App.Result)(-1)));
                Finish();
            }
        }

        protected override async void BtnRightOnClick(object sender, EventArgs eventArgs)
        {
            base.BtnRightOnClick(sender, eventArgs);
            // In edit mode a tap saves. Edit mode is left only when OnSaveClick reports success,
            // and the fragment is told the resulting mode either way.
            if (_isEditMode)
            {
                if (await _profile.OnSaveClick())
                {
                    _isEditMode = !_isEditMode;
                }
                _profile.SetEditMode(_isEditMode);
            }
            else
            {
                // Entering edit mode relabels the button with the save caption, then switches the
                // fragment.
                SetRightButtonBackground(Settings.Views.Profile.ProfileSaveCaption.Value);
                _isEditMode = !_isEditMode;
                _profile.SetEditMode(_isEditMode);
            }
        }
    }
}
