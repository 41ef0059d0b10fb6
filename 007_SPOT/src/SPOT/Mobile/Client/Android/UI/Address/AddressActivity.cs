/*
 * Edits one address in a hosted fragment and hands the result back to the caller through a result
 * intent. The caller packs an address name, an address and an optional primary address into intent
 * extras with the static helpers; the addresses travel as JSON strings. OnCreate unpacks them into
 * the fragment. Every way out goes through Done, which sends the fragment's current model back
 * under the same keys. A save returns Ok and a back press returns Canceled.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using System;

namespace SPOT.Mobile.Client.Android.UI.Address
{
    [Activity(Label = "AddressActivity", WindowSoftInputMode = SoftInput.AdjustResize)]
    public class AddressActivity : BaseAppCompatActivity
    {
        /// <summary>
        /// Extra keys shared by callers and this activity. The two address keys hold JSON text and
        /// the name key holds a plain string.
        /// </summary>
        public static readonly string AddressNameArgs = "AddressNameArgs";
        public static readonly string AddressArgs = "AddressArgs";
        public static readonly string PrimaryAddressArgs = "PrimaryAddressArgs";

        /// <summary>
        /// Looked up in OnCreate, so every handler below assumes OnCreate has already run.
        /// </summary>
        AddressFragment _address;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            // The name extra becomes the window title and is later reused as the fragment's label
            // and as the name in the result intent; it is null when the caller left it out.
            Title = GetAddressNameFromIntent(Intent);

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.track_noauth_activity);

            SetActionBar();

            SPOT.Mobile.Client.Android.Code.ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.rootLayout), Settings.Views.General.BackgroundImage);

            _address = (AddressFragment)FragmentManager.FindFragmentById(Resource.Id.address);

            _address.SetAddressName(Title);

            _address.OnSave += OnAddressOnOnSave;

            var addressModel = GetAddressModelFromIntent(Intent);
            var primaryAddressModel = GetPrimaryAddressModelFromIntent(Intent);

            // Either model may be null when its extra was absent or blank.
            _address.SetModel(addressModel, primaryAddressModel);
        }

        private void OnAddressOnOnSave(object sender, EventArgs args)
        {
            Done(false);
        }

        /// <summary>
        /// Addresses are written only when non-null, so a missing one reads back as null; the name
        /// is written even when it is null.
        /// </summary>
        public static void SetAddressToIntent(Intent intent, string addressTypeName, AddressModel address,
            AddressModel primaryAddress = null)
        {
            if (address != null)
            {
                var addressJson = JsonConvert.SerializeObject(address);
                intent.PutExtra(AddressArgs, addressJson);
            }

            if (primaryAddress != null)
            {
                var primaryJson = JsonConvert.SerializeObject(primaryAddress);
                intent.PutExtra(PrimaryAddressArgs, primaryJson);
            }

            intent.PutExtra(AddressNameArgs, addressTypeName);
        }

        /// <summary>
        /// A missing, empty or whitespace-only extra gives null; otherwise Json.NET deserializes
        /// the text, and malformed JSON throws.
        /// </summary>
        public static AddressModel GetAddressModelFromIntent(Intent intent)
        {
            var addressJson = intent.GetStringExtra(AddressArgs);

            if (string.IsNullOrWhiteSpace(addressJson))
            {
                return null;
            }

            var model = JsonConvert.DeserializeObject<AddressModel>(addressJson);

            return model;
        }

        public static AddressModel GetPrimaryAddressModelFromIntent(Intent intent)
        {
            var addressJson = intent.GetStringExtra(PrimaryAddressArgs);

            if (string.IsNullOrWhiteSpace(addressJson))
            {
                return null;
            }

            var model = JsonConvert.DeserializeObject<AddressModel>(addressJson);

            return model;
        }

        /// <summary>
        /// Returns null when the extra is missing.
        /// </summary>
        public static string GetAddressNameFromIntent(Intent intent)
        {
            var name = intent.GetStringExtra(AddressNameArgs);
            return name;
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            Done(true);
        }

        /// <summary>
        /// The hardware Back key finishes with a Canceled result, like the toolbar back button;
        /// every other key keeps the base handling.
        /// </summary>
        public override bool OnKeyDown(Keycode keyCode, KeyEvent e)
        {
            // Override hardware back button to always return the old address
            if (keyCode == Keycode.Back)
            {
                Done(true);
                return false;
            }
            else
            {
                return base.OnKeyDown(keyCode, e);
            }
        }

        /// <summary>
        /// The result intent holds only the fragment's current model and the title, never the
        /// primary address. Even a Canceled result carries the edited model, so the caller must
        /// check the result code to tell a save from a back press.
        /// </summary>
        private void Done(bool isReturn)
        {
            var model = _address.GetModel();

            // Return the new address with old data
            Intent resultIntent = new Intent();
            SetAddressToIntent(resultIntent, Title, model);

            SetResult(isReturn ? Result.Canceled : Result.Ok, resultIntent);
            Finish();
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);

            // Detaches the save handler added in OnCreate, so the fragment no longer calls into
            // this activity.
            _address.OnSave -= OnAddressOnOnSave;
        }
    }
}
