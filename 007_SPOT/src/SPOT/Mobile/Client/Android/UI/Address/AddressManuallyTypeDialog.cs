using System.Linq;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Text;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using AppSettings = SPOT.Mobile.Client.AppFramework.AppSettings;

namespace SPOT.Mobile.Client.Android.UI.Address
{
    /// <summary>
    /// The customer types the address by its parts; the address goes to the target fragment's OnActivityResult.
    /// </summary>
    public class AddressManuallyTypeDialog : DialogFragment
    {
        private static readonly string AddressArgs = nameof(AddressArgs);
        private static readonly string RequestCodeArgs = nameof(RequestCodeArgs);

        private static AppSettings Settings => AndroidApp.Settings;

        private AddressModel _address;
        private EditWithIcon _etAddress1;
        private EditWithIcon _etAddress2;
        private EditWithIcon _etCity;
        private EditWithIcon _etState;
        private EditWithIcon _etZipCode;

        private int RequestCode { get; set; }

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            RequestCode = Arguments.GetInt(RequestCodeArgs);
            _address = JsonConvert.DeserializeObject<AddressModel>(Arguments.GetString(AddressArgs));
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.AddressManuallyTypeDialog, container, false);

            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvTitle), Settings.Views.Signup.ManualAddressTitle, Settings.Views.General.ViewTitleFont, Settings.Views.General.PrimaryColor);

            _etAddress1 = Field(view, Resource.Id.etAddress1, Settings.Views.General.InputFields.Address1InputFieldHint, _address.Address1);
            _etAddress2 = Field(view, Resource.Id.etAddress2, Settings.Views.General.InputFields.Address2InputFieldHint, _address.Address2);
            _etCity = Field(view, Resource.Id.etCity, Settings.Views.General.InputFields.CityInputFieldHint, _address.City);
            _etState = Field(view, Resource.Id.etState, Settings.Views.General.InputFields.StateProvinceInputFieldHint, _address.State);
            _etZipCode = Field(view, Resource.Id.etZipcode, Settings.Views.General.InputFields.PostalCodeInputFieldHint, _address.Zip);

            string[] postalCodeMasks = Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value).ToArray();
            _etZipCode.EditText.InputType = postalCodeMasks.IsAllNumericMasks() ? InputTypes.ClassNumber : InputTypes.ClassText;
            _etZipCode.EditText.TextChanged += new EditMaskDelegate(postalCodeMasks, EditMaskDelegate.EditMaskType.PostCode).Delegate;

            TextView btnOK = (TextView)view.FindViewById(Resource.Id.btnOk);
            ResourceHelpers.SetFrameworkButtonAttributes(btnOK, Settings.Views.General.Buttons.OKButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            TextView btnCancel = (TextView)view.FindViewById(Resource.Id.btnCancel);
            ResourceHelpers.SetFrameworkButtonAttributes(btnCancel, Settings.Views.General.Buttons.CancelButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.SecondaryButtonForeColor, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            btnOK.Click += (sender, args) =>
            {
                Intent intent = new Intent();
                intent.PutExtra(AddressArgs, JsonConvert.SerializeObject(new AddressModel
                {
                    Addressee = _address.Addressee,
                    Address1 = _etAddress1.Text,
                    Address2 = _etAddress2.Text,
                    City = _etCity.Text,
                    State = _etState.Text,
                    Zip = _etZipCode.Text,
                    PostalCodeMask = _address.PostalCodeMask
                }));
                SetResult(Result.Ok, intent);
            };
            btnCancel.Click += (sender, args) => SetResult(Result.Canceled, null);

            return view;
        }

        public override void OnCancel(IDialogInterface dialog)
        {
            TargetFragment?.OnActivityResult(RequestCode, Result.Canceled, null);
            base.OnCancel(dialog);
        }

        private static EditWithIcon Field(View view, int id, StringProperty hint, string text)
        {
            EditWithIcon field = view.FindViewById<EditWithIcon>(id);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(field, Settings.Views.General.InputFields.AddressInputFieldIcon, hint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
            field.Text = text;
            return field;
        }

        private void SetResult(Result result, Intent intent)
        {
            TargetFragment.OnActivityResult(RequestCode, result, intent);
            Dismiss();
        }

        public static AddressModel GetAddressModel(Intent intent)
        {
            return JsonConvert.DeserializeObject<AddressModel>(intent.GetStringExtra(AddressArgs));
        }

        public static AddressManuallyTypeDialog NewInstance(string address, int requestCode)
        {
            return NewInstance(new AddressModel { Address1 = address ?? string.Empty }, requestCode);
        }

        public static AddressManuallyTypeDialog NewInstance(AddressModel address, int requestCode)
        {
            var bundle = new Bundle();
            bundle.PutString(AddressArgs, JsonConvert.SerializeObject(address));
            bundle.PutInt(RequestCodeArgs, requestCode);

            return new AddressManuallyTypeDialog { Arguments = bundle };
        }
    }
}
