/*
 * Collects the user's home address during sign-up and stores it as
 * model.BillingInfo.PrimaryAddress. An autocomplete field suggests addresses, and picking one
 * resolves it into an AddressModel; a separate field supplies the apartment number, which becomes
 * Address2. Editing the text so it no longer matches the stored address resets that address, which
 * is how ValidateFragment knows the text still needs resolving. On submit, unresolved text is
 * looked up; if the lookup finds nothing and raised no error, a manual-entry dialog opens, and
 * ValidateFragment waits on a TaskCompletionSource that OnActivityResult completes. The final
 * address is validated and, if valid, the whole model is saved to shared preferences.
 */
using Android.Gms.Common;
using Android.Gms.Common.Apis;
using Android.OS;
using Android.Runtime;
using Android.Text;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Address.Adapter;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using System;
using System.Linq;
using SPOT.Mobile.Client.Android.UI.Address;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    public class SignUpHomeAddressFragment : SignUpPageFragment, GoogleApiClient.IConnectionCallbacks, GoogleApiClient.IOnConnectionFailedListener
    {
        /// <summary>
        /// Used both as the request code passed to the manual-entry dialog and as its
        /// target-fragment code, so OnActivityResult can recognise that dialog's result.
        /// </summary>
        private readonly int _manualAddressTypeRequestCode = 102;
        /// <summary>
        /// Tag under which the manual-entry dialog is shown in the FragmentManager.
        /// </summary>
        private readonly string _manualAddressTypeRequestType = "_manualAddressTypeRequestType";

        private TextViewBase _tvTitle;
        private TextViewBase _tvSubtitle;
        private DelayAutoCompleteTextView _address;
        private ProgressBar _addressLoading;
        private TextView _tvAddressTitle;
        private string _addressName;
        private EditWithIcon _etAddressAptNumber;
        private AddressAutoCompleteAdapter _addressAutoCompleteAdapter;
        /// <summary>
        /// Connects the manual-entry dialog's result to the awaiting ValidateFragment. A new
        /// instance is created each time the dialog is shown, and OnActivityResult completes it.
        /// </summary>
        private System.Threading.Tasks.TaskCompletionSource<AddressModel> _taskManualType;

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container,
            Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.fragment_signup_home_address, container, false);
            view.FindViewById<ViewGroup>(Resource.Id.content_layout);

            _tvTitle = view.FindViewById<TextViewBase>(Resource.Id.viewTitle);
            // If model is null, firstname is null and the name slot in the title is left blank.
            string firstname = model?.UserInfo.FirstName.Trim().ToUpper();

            // Trim then TrimEnd(',') remove trailing spaces and commas left by the template, e.g.
            // "HELLO, " becomes "HELLO," and then "HELLO".
            ResourceHelpers.SetFrameworkLabelAttributes(_tvTitle,
                String.Format(FragmentWithContextProperty.Settings.Views.Signup.ViewTitle.Value, firstname).Trim().TrimEnd(','),
                FragmentWithContextProperty.Settings.Views.General.ViewTitleFont,
                FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            _tvSubtitle = view.FindViewById<TextViewBase>(Resource.Id.viewSubTitle);
            ResourceHelpers.SetFrameworkLabelAttributes(_tvSubtitle,
                FragmentWithContextProperty.Settings.Views.Signup.AddressInformationText,
                FragmentWithContextProperty.Settings.Views.General.MainSubtitleFont,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            _addressLoading = view.FindViewById<ProgressBar>(Resource.Id.pbLoading);
            _address = view.FindViewById<DelayAutoCompleteTextView>(Resource.Id.etAddress);

            ResourceHelpers.SetFrameworkEditWithIconAttributes(_address,
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address1InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            _etAddressAptNumber = view.FindViewById<EditWithIcon>(Resource.Id.etAptNumber);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etAddressAptNumber,FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address2InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            _addressAutoCompleteAdapter = new AddressAutoCompleteAdapter(Activity);
            _address.Adapter = _addressAutoCompleteAdapter;
            _address.SetLoadingIndicator(_addressLoading);
            // The adapter is only asked for suggestions after at least two characters are typed.
            _address.Threshold = 2;
            _address.ItemClick += OnAddressOnItemClick;

            // Creating an empty PrimaryAddress first means ResetAddress and the comparison below
            // never see null. The loading bar shows whenever the field has text. Any text that
            // differs from the stored address's ToString clears the stored address, so a
            // hand-edited string is never paired with a previously resolved address.
            _address.TextChanged += (sender, args) =>
            {
                if (model.BillingInfo.PrimaryAddress == null)
                {
                    model.BillingInfo.PrimaryAddress = new AddressModel();
                }

                var s = args.Text.Count();
                _addressLoading.Visibility = s > 0 ? ViewStates.Visible : ViewStates.Gone;

                if (!string.Equals(model.BillingInfo.PrimaryAddress?.ToString(),
                    args.Text.ToString()))
                {
                    model.BillingInfo.PrimaryAddress.ResetAddress();
                }
            };

            return view;
        }

        private void OnAddressOnItemClick(object sender, AdapterView.ItemClickEventArgs args)
        {
            FindAndSetAddress(args);
        }

        /// <summary>
        /// Shows the chosen suggestion's text at once, then resolves it through RequestWrapper.
        /// Afterwards the field is rewritten with the resolved model's ToString, so the text equals
        /// PrimaryAddress.ToString(). That equality lets ValidateFragment skip re-resolving.
        /// </summary>
        private async void FindAndSetAddress(AdapterView.ItemClickEventArgs args)
        {
            AddressAutocomplete address = _addressAutoCompleteAdapter[args.Position];
            _address.SetTextWithoutSearch(address.ToString());
            await RequestWrapper.ExecuteRequest(Activity, async helper =>
            {
                AddressModel resolveAddress = await AddressHelper.ResolveAddress(address);

                model.BillingInfo.PrimaryAddress = resolveAddress;

                _address.SetTextWithoutSearch(model.BillingInfo.PrimaryAddress.ToString());
                // A newly chosen address invalidates any apartment number typed for the previous
                // one.
                _etAddressAptNumber.Text = "";

            });
        }

        /// <summary>
        /// When no address is stored, a blank AddressModel is validated instead, so the validator
        /// always gets an object and reports the missing fields. On failure the detailed messages
        /// are shown as a toast before false is returned.
        /// </summary>
        private bool Validate()
        {
            AddressModelValidator validator = new AddressModelValidator();
            AddressModel address = model.BillingInfo.PrimaryAddress ?? new AddressModel();
            ModelValidationResult result = validator.Validate(FragmentWithContextProperty.Settings, address);

            if (result.IsValid)
            {
                return true;
            }

            ShowValidateError(result);

            return false;
        }

        private void ShowValidateError(ModelValidationResult validationResult)
        {
            // Puts each validation error message on its own line of a single short toast.
            string errorMessage = string.Join(System.Environment.NewLine, validationResult.Results.Select(r => r.ErrorMessage).ToList());

            Toast.MakeText(Context, errorMessage, ToastLength.Short).Show();
        }

        /// <summary>
        /// Refills both fields from a stored address. When none is stored, the fields are left as
        /// they are.
        /// </summary>
        protected override void RestoreFromModel()
        {
            if (model.BillingInfo.PrimaryAddress != null)
            {
                _address.SetTextWithoutSearch(model.BillingInfo.PrimaryAddress.ToString());
                _etAddressAptNumber.Text = model.BillingInfo.PrimaryAddress.Address2;
            }
        }

        /// <summary>
        /// Nothing to copy here, because the text handler, FindAndSetAddress and ValidateFragment
        /// write to the model directly.
        /// </summary>
        protected override void SetModel()
        {
        }

        public override void SetPartialSignupData()
        {
            // Records the raw field text, whether or not it was ever resolved.
            model.SignUpAttempt.PrimaryAddress = _address.Text; 
        }

        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);
        }

        /// <summary>
        /// Blank text fails at once: the address is set to AddressModel.Empty and the
        /// unresolved-address message is returned. Text that differs from the stored address's
        /// string, meaning it was typed rather than picked or restored, is resolved from the free
        /// text before validation.
        /// </summary>
        public override async System.Threading.Tasks.Task<SubmitResult> ValidateFragment()
        {
            if (string.IsNullOrWhiteSpace(_address.Text.ToString()))
            {
                var message = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.AddressUnresolvedError.Value;
                model.BillingInfo.PrimaryAddress = AddressModel.Empty;
                return new SubmitResult(new ModelValidationResult(FragmentWithContextProperty.Settings,
                    new[] { new System.ComponentModel.DataAnnotations.ValidationResult(message) }.ToList()), false);
            }

            if (!string.Equals(model.BillingInfo.PrimaryAddress.ToString(),
                _address.Text.ToString()))
            {
                {
                    // Separates a lookup that failed and already showed the user an error or
                    // offline dialog from one that simply returned no match. Only the no-match
                    // case opens the manual-entry dialog.
                    var isExcaptionWasHandled = false;
                    AddressModel resolveAddress = null;
                    await RequestWrapper.ExecuteRequest(Activity, async helper =>
                    {
                        resolveAddress = await AddressHelper.ResolveAddress(_address.Text);
                    }, new RequestWrapper.ExceptionHandler(exception =>
                    {
                        isExcaptionWasHandled = true;
                        DialogHelper.ShowAlertDialog(exception.Message, Activity);
                    })
                    { OfflineExceptionAction = exception =>
                        {
                            isExcaptionWasHandled = true;
                            DialogHelper.ShowAlertOfflineDialog(Activity, null);
                        }
                    });
                   
                    if (!isExcaptionWasHandled && resolveAddress == null)
                    {
                        // The dialog targets this fragment with request code 102, so its outcome
                        // arrives through OnActivityResult. This method then suspends on the
                        // TaskCompletionSource until that callback sets a model, or null if the
                        // dialog was not confirmed.
                        AddressManuallyTypeDialog dialog = AddressManuallyTypeDialog.NewInstance(_address.Text, _manualAddressTypeRequestCode);
                        dialog.SetTargetFragment(this, _manualAddressTypeRequestCode);
                        dialog.Show(FragmentManager, _manualAddressTypeRequestType);
                        _taskManualType = new System.Threading.Tasks.TaskCompletionSource<AddressModel>();
                        AddressModel result = await _taskManualType.Task;
                        resolveAddress = result;
                    }
                    // After a failed lookup or a cancelled dialog, a blank AddressModel is stored
                    // so the Address2 assignment below has an object and Validate reports the
                    // missing data.
                    model.BillingInfo.PrimaryAddress = resolveAddress ?? new AddressModel();
                }
            }

            // The apartment field always overrides whatever Address2 the resolver or dialog
            // produced.
            model.BillingInfo.PrimaryAddress.Address2 = _etAddressAptNumber.Text;

            if (Validate())
            {
                // Only a valid address persists the whole sign-up model. On failure, Validate has
                // already shown the detailed toast, and the returned result carries only the
                // generic unresolved-address message.
                _sharedPreference.SetModel(model);
                return new SubmitResult(ModelValidationResult.CreateValidResult(), false);
            }
            else
            {
                var message = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.AddressUnresolvedError.Value;
                return new SubmitResult(new ModelValidationResult(FragmentWithContextProperty.Settings,
                    new[] { new System.ComponentModel.DataAnnotations.ValidationResult(message) }.ToList()), false);
            }
        }

        /// <summary>
        /// Only request code 102 is handled. An Ok result is parsed into an AddressModel from the
        /// intent; any other result code completes the awaiting task with null, which
        /// ValidateFragment treats as no address.
        /// </summary>
        public override void OnActivityResult(int requestCode, [GeneratedEnum] global::Android.App.Result resultCode, global::Android.Content.Intent data)
        {
            if (_manualAddressTypeRequestCode == requestCode)
            {
                if (resultCode == global::Android.App.Result.Ok)
                {
                    AddressModel newAddressModel = AddressManuallyTypeDialog.GetAddressModel(data);
                    _taskManualType.SetResult(newAddressModel);
                }
                else
                {
                    _taskManualType.SetResult(null);
                }
            }
        }

        #region Google API Client Callbacks

        /// <summary>
        /// These Google API client callbacks have empty bodies and change no state.
        /// </summary>
        public void OnConnected(Bundle connectionHint)
        {
        }

        public void OnConnectionSuspended(int cause)
        {
        }

        public void OnConnectionFailed(ConnectionResult result)
        {
        }
        #endregion
    }
}
