/*
 * Runs the address step of sign-up: it inflates five address inputs and two labels, styles them
 * from the shared settings, and restricts and masks the postal code field according to the
 * configured masks. Text moves between the inputs and the shared sign-up model in both directions:
 * RestoreFromModel fills the fields from the billing address, while SetModel and
 * SetPartialSignupData write a fresh AddressModel built by GetModel. ValidateFragment checks that
 * same snapshot with AddressModelValidator unless address validation is turned off in settings.
 * OnCreateView must run before any of the other methods, because it is the only place the input
 * fields are assigned.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using Android.Widget;
using Android.App;
using Android.Content;
using Android.OS;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using Android.Views;
using Android.Text;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Core.Common;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
	/// <summary>
	/// AdjustPan pans the window rather than resizing it, so the focused address field stays in
	/// view when the soft keyboard opens.
	/// </summary>
	[Activity(Theme = "@style/MyThemeNoTitle", Label = "SignUpAddressActivity", WindowSoftInputMode = SoftInput.AdjustPan)]
	public class SignUpPageAddressFragment : SignUpPageFragment
    {
        /// <summary>
        /// These five inputs are null until OnCreateView runs; every other method reads them
        /// directly.
        /// </summary>
        private EditWithIcon _etAddressLine1;
        private EditWithIcon _etAddressLine2;
        private EditWithIcon _etCity;
        private EditWithIcon _etState;
        private EditWithIcon _etZipCode;
        
        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            // Passing false for attachToRoot leaves attaching the returned view to the container,
            // which the fragment machinery does itself.
            View rootView = inflater.Inflate(Resource.Layout.SignUpAddressContentView, container, false);
            
            ((TextView)rootView.FindViewById<TextViewBase>(Resource.Id.tvAddressTitle)).SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.Profile.AddressTitle,
                FragmentWithContextProperty.Settings.Views.General.ViewTitleFont,
                FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            ((TextView)rootView.FindViewById<TextViewBase>(Resource.Id.tvAddressSpecify)).SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.Profile.AddressSpecifyMessage,
                FragmentWithContextProperty.Settings.Views.General.MainSubtitleFont, 
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            // All five inputs share one icon, font and pair of colours; only the hint differs, so
            // a styling change applied to one field usually belongs on all five.
            _etAddressLine1 = rootView.FindViewById<EditWithIcon>(Resource.Id.etAddress1);
            _etAddressLine1.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address1InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, 
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            
            _etAddressLine2 = rootView.FindViewById<EditWithIcon>(Resource.Id.etAddress2);
            _etAddressLine2.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address2InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, 
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            _etCity = rootView.FindViewById<EditWithIcon>(Resource.Id.etCity);
            _etCity.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.CityInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, 
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            
            _etState = rootView.FindViewById<EditWithIcon>(Resource.Id.etState);
            _etState.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.StateProvinceInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, 
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            
            _etZipCode = rootView.FindViewById<EditWithIcon>(Resource.Id.etZipcode);
            _etZipCode.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PostalCodeInputFieldHint, 
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, 
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            // Apply zip code mask as well as numeric input restrictions if applicable
            _etZipCode.EditText.InputType = MaskHelper.IsAllNumericMasks(FragmentWithContextProperty.Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value).ToArray()) ? InputTypes.ClassNumber : InputTypes.ClassText;
            // The handler goes on the inner EditText, not the wrapper, and is built from the same
            // list of postal-code mask strings that decides the input type above, using the
            // PostCode mask type.
            _etZipCode.EditText.TextChanged += new EditMaskDelegate(FragmentWithContextProperty.Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value).ToArray(), EditMaskDelegate.EditMaskType.PostCode).Delegate;

            return rootView;
        }

        /// <summary>
        /// If PrimaryAddress is null, the fields keep whatever text they already have and are not
        /// cleared.
        /// </summary>
        protected override void RestoreFromModel()
        {
            // If no value is found for primary address, we early out.
            if (this.model.BillingInfo.PrimaryAddress == null) return;
            // Each field maps one-to-one to an AddressModel property, in the same order that
            // GetModel reads them back.
            this._etAddressLine1.Text = this.model.BillingInfo.PrimaryAddress.Address1;
            this._etAddressLine2.Text = this.model.BillingInfo.PrimaryAddress.Address2;
            this._etCity.Text = this.model.BillingInfo.PrimaryAddress.City;
            this._etState.Text = this.model.BillingInfo.PrimaryAddress.State;
            this._etZipCode.Text = this.model.BillingInfo.PrimaryAddress.Zip;
        }

        /// <summary>
        /// Replaces the billing address with a new object each time rather than editing the
        /// existing one, so any earlier reference to the old address keeps its old values.
        /// </summary>
        protected override void SetModel()
        {
            this.model.BillingInfo.PrimaryAddress = GetModel();
        }

        /// <summary>
        /// Builds a snapshot of the current field text exactly as typed, with no trimming or
        /// defaults, so empty inputs give empty properties.
        /// </summary>
        private AddressModel GetModel()
        {
            return new AddressModel
            {
                Address1 = this._etAddressLine1.Text, 
                Address2 = this._etAddressLine2.Text, 
                City = this._etCity.Text, 
                State = this._etState.Text, 
                Zip = this._etZipCode.Text
            };
        }

        /// <summary>
        /// Validates the currently populated field values.
        /// </summary>
        public override Task<SubmitResult> ValidateFragment()
        {
            // If the address validation is disabled, simply return a successful validation result.
            if (FragmentWithContextProperty.Settings.Views.General.DisableAddressValidation.Value)
            {
                // The check runs synchronously, so the result is wrapped in a completed task; when
                // validation is disabled, no address model is built at all.
                return Task.FromResult(SubmitResult.CreateValidResult());
            }

            // Validation uses a fresh snapshot of the fields and does not change the shared model;
            // that is left to SetModel.
            var testAddress = this.GetModel();
            // The validator receives the full settings together with the address, so its rules can
            // come from configuration as well as from the field values.
            var validator = new AddressModelValidator();
            // Generate a result. If the result is valid, we accept it.
            // Otherwise, we invalidate it with the error message from validation.
            return Task.FromResult(new SubmitResult(validator.Validate(FragmentWithContextProperty.Settings, testAddress), false));
        }

        /// <summary>
        /// Records the address only as its string form on the sign-up attempt; BillingInfo is not
        /// touched here.
        /// </summary>
        public override void SetPartialSignupData()
        {
            this.model.SignUpAttempt.PrimaryAddress = this.GetModel().ToString();
        }
    }

}
