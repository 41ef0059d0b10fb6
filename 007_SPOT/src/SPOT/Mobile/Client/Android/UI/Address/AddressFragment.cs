/*
 * Lets the user enter a street address with autocomplete, resolve it to a structured AddressModel,
 * add an apartment number, validate it and raise OnSave. Typing shows a loading indicator and
 * resets the model's address once the text no longer matches it. Picking a suggestion resolves it
 * and writes the result back into the field. Save resolves free text that differs from the model,
 * and if nothing is found it opens a manual-entry dialog whose result comes back through
 * OnActivityResult and completes a TaskCompletionSource that the save handler awaits. SetModel,
 * SetAddressName and RestoreFromModel write into the views, so they need OnCreateView to have run
 * first.
 */
using Android.App;
using Android.Content;
using Android.Graphics;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using System;
using System.Linq;
using System.Threading.Tasks;
using AddressHelper = SPOT.Mobile.Client.Android.Code.AddressHelper;
using DelayAutoCompleteTextView = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.DelayAutoCompleteTextView;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using ProgressBar = Android.Widget.ProgressBar;
using AddressAutoCompleteAdapter = SPOT.Mobile.Client.Android.UI.Address.Adapter.AddressAutoCompleteAdapter;

namespace SPOT.Mobile.Client.Android.UI.Address
{
    public class AddressFragment : RestoreFragment<AddressFragmentModel>
    {
        private Widget.ViewBase.DelayAutoCompleteTextView _address;
        private ProgressBar _addressLoading;
        private TextView _tvAddressTitle;
        private string _addressName;
        private EditWithIcon _etAddressAptNumber;
        private Button _btnSave;
        /// <summary>
        /// The dialog is given this as its target fragment with this code, and OnActivityResult
        /// only completes the pending manual entry when the result carries the same code.
        /// </summary>
        private readonly int _manualAddressTypeRequestCode = 102;
        /// <summary>
        /// Tag under which the manual-entry dialog is added to the FragmentManager.
        /// </summary>
        private readonly string _manualAddressTypeRequestType = "_manualAddressTypeRequestType";

        /// <summary>
        /// Starts with an empty handler, so raising it with no subscribers does not hit a null
        /// delegate.
        /// </summary>
        public event EventHandler OnSave = (sender, args) => { };

        private AddressAutoCompleteAdapter _addressAutoCompleteAdapter;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // Each creation starts with an empty model, so Address and PrimaryAddress are null
            // until SetModel or a save fills them.
            Model = new AddressFragmentModel();
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.fragment_address, container, false);

            _tvAddressTitle = view.FindViewById<TextView>(Resource.Id.tv_address_title);
            _tvAddressTitle.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.Profile.AddressTitle,
                FragmentWithContextProperty.Settings.Views.General.ViewTitleFont,
                FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            view.FindViewById<TextViewBase>(Resource.Id.tv_address_specify_message)
               .SetFrameworkLabelAttributes(
                   FragmentWithContextProperty.Settings.Views.Profile.AddressSpecifyMessage,
                   FragmentWithContextProperty.Settings.Views.General.MainSubtitleFont,
                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            var addressIcon = view.FindViewById<ImageView>(Resource.Id.iv_address_icon);
            addressIcon.SetImageBitmap(FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon.Bitmap());

            _addressLoading = view.FindViewById<ProgressBar>(Resource.Id.address_loading);

            _address = view.FindViewById<Widget.ViewBase.DelayAutoCompleteTextView>(Resource.Id.et_profile_address);
            _address.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address1InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            _etAddressAptNumber = view.FindViewById<Widget.ViewBase.EditWithIcon>(Resource.Id.et_profile_address1);

            _etAddressAptNumber.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address2InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );

            _btnSave = view.FindViewById<Widget.ViewBase.Button>(Resource.Id.btn_save_address);
            _btnSave.SetFrameworkButtonAttributes(
                FragmentWithContextProperty.Settings.Views.General.Buttons.SaveButtonCaption,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFont,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            // PrimaryAddress is only set here if SetModel ran between OnCreate and creating the
            // view; RestoreFromModel sets the same hint later otherwise.
            if (Model.PrimaryAddress != null)
            {
                _address.Hint = Model.PrimaryAddress.ToString();
            }

            _addressAutoCompleteAdapter = new AddressAutoCompleteAdapter(Activity);
            _address.Adapter = _addressAutoCompleteAdapter;
            _address.SetLoadingIndicator(_addressLoading);
            // Suggestions are requested only once at least two characters are typed.
            _address.Threshold = 2;
            _address.ItemClick += OnAddressOnItemClick;

            _btnSave.Click += async (sender, args) =>
            {
                // An empty or whitespace field saves a fresh empty AddressModel and skips
                // validation, so the user can clear the address.
                if (string.IsNullOrWhiteSpace(_address.Text.ToString()))
                {
                    Model.Address = new AddressModel();
                    OnSave(this, EventArgs.Empty);
                    return;
                }

                // Resolve only when there is no resolved address or the text differs from its
                // string form; after a suggestion is picked, the text equals
                // Model.Address.ToString(), so no second lookup happens.
                if (Model.Address == null || !string.Equals(Model.Address.ToString(), _address.Text.ToString()))
                {
                    var adapter = _address.Adapter;
                    // Set by either error handler so that a failed request shows its own dialog
                    // and does not also open manual entry.
                    bool isExcaptionWasHandled = false;
                    AddressModel resolveAddress = null;
                    await RequestWrapper.ExecuteRequest(Activity, async helper => resolveAddress = await AddressHelper.ResolveAddress(_address.Text),
                        new RequestWrapper.ExceptionHandler(exception =>
                        {
                            isExcaptionWasHandled = true;
                            DialogHelper.ShowAlertDialog(exception.Message, Activity);
                        })
                    {
                        OfflineExceptionAction = exception =>
                        {
                            isExcaptionWasHandled = true;
                            DialogHelper.ShowAlertOfflineDialog(Activity);
                        }
                    }
                    );
                    // Reached when the lookup succeeded but found nothing, for example for text
                    // that matches no known address.
                    if (!isExcaptionWasHandled && resolveAddress == null)
                    {
                        var manualAddressTypeDialog = AddressManuallyTypeDialog.NewInstance(_address.Text, _manualAddressTypeRequestCode);
                        manualAddressTypeDialog.SetTargetFragment(this, _manualAddressTypeRequestCode);
                        manualAddressTypeDialog.Show(FragmentManager, _manualAddressTypeRequestType);
                        // Created after Show and completed in OnActivityResult, so the await below
                        // suspends the click handler until the dialog returns; a cancelled dialog
                        // gives null.
                        _taskManualType = new TaskCompletionSource<AddressModel>();
                        var addressModel = await _taskManualType.Task;
                        resolveAddress = addressModel;
                    }

                    // Falls back to an empty model so that the Address2 assignment below always
                    // has an object.
                    Model.Address = resolveAddress ?? new AddressModel();
                }

                // The apartment number is taken from its field on every save, whichever path set
                // Model.Address.
                Model.Address.Address2 = _etAddressAptNumber.Text;
                // OnSave is raised only when validation passes; otherwise Validate has already
                // shown the errors.
                if (Validate())
                {
                    OnSave(this, EventArgs.Empty);
                }
            };

            _address.TextChanged += (sender, args) =>
            {
                var adaptsCount = args.Text.Count();

                // The indicator shows for any non-empty text, for example one typed character,
                // even below the two-character suggestion threshold.
                _addressLoading.Visibility = adaptsCount > 0 ? ViewStates.Visible : ViewStates.Gone;

                // Editing a picked or restored address, for example appending a character, makes
                // the text differ from the model's string form and calls ResetAddress on the
                // model.
                if (Model.Address != null && !string.Equals(Model.Address.ToString(), args.Text.ToString()))
                {
                    Model.Address.ResetAddress();
                }
            };

            return view;
        }

        private void OnAddressOnItemClick(object sender, AdapterView.ItemClickEventArgs args)
        {
            FindAndSetAddress(args);
        }

        /// <summary>
        /// Async void because it runs from the item click event. The suggestion's text is shown at
        /// once without starting a new search; after resolving, the resolved address's own string
        /// replaces it and the apartment field is cleared.
        /// </summary>
        private async void FindAndSetAddress(AdapterView.ItemClickEventArgs args)
        {
            _address.SetTextWithoutSearch(_addressAutoCompleteAdapter[args.Position].ToString());
            await RequestWrapper.ExecuteRequest(Activity, async helper =>
            {
                var selectedAddress = await AddressHelper.ResolveAddress(_addressAutoCompleteAdapter[args.Position]);
                Model.Address = selectedAddress;
                _address.SetTextWithoutSearch(Model.Address.ToString());
                _etAddressAptNumber.Text = "";
            });
        }

        /// <summary>
        /// Pending manual-entry result, replaced by the save handler each time the dialog opens and
        /// completed by OnActivityResult.
        /// </summary>
        TaskCompletionSource<AddressModel> _taskManualType = null;
        public override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
            // Results with any other request code only reach the base implementation.
            if (_manualAddressTypeRequestCode == requestCode)
            {
                // Ok yields the address read from the result intent; any other result completes
                // the wait with null, which the save handler turns into an empty AddressModel.
                if (resultCode == Result.Ok)
                {
                    var address = AddressManuallyTypeDialog.GetAddressModel(data);
                    _taskManualType.SetResult(address);
                }
                else
                {
                    _taskManualType.SetResult(null);
                }
            }
        }

        /// <summary>
        /// A null addressModel becomes an empty AddressModel, while primaAddress may stay null and
        /// then sets no hint.
        /// </summary>
        public void SetModel(AddressModel addressModel, AddressModel primaAddress = null)
        {
            Model.Address = addressModel ?? new AddressModel();
            Model.PrimaryAddress = primaAddress;
            RestoreFromModel();
        }

        /// <summary>
        /// Sets the title text directly, replacing the label text from settings.
        /// </summary>
        public void SetAddressName(string addressName)
        {
            _addressName = addressName;
            _tvAddressTitle.Text = _addressName;
        }

        /// <summary>
        /// Validates the current address against the settings and falls back to an empty
        /// AddressModel when none exists; on failure ShowValidateError displays the result and
        /// false is returned.
        /// </summary>
        private bool Validate()
        {
            var validator = new AddressModelValidator();
            var address = Model?.Address ?? new AddressModel();

            var result = validator.Validate(FragmentWithContextProperty.Settings, address);
            if (!result.IsValid)
            {
                ShowValidateError(result);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Writes the model back into the views without starting an autocomplete search, so
        /// restoring state does not pop up suggestions.
        /// </summary>
        protected override void RestoreFromModel()
        {
            if (Model?.Address != null)
            {
                _address.SetTextWithoutSearch(Model.Address.ToString());
                _etAddressAptNumber.Text = Model.Address.Address2;
            }

            if (Model?.PrimaryAddress != null)
            {
                _address.Hint = Model.PrimaryAddress.ToString();
            }
        }

        /// <summary>
        /// Returns null until SetModel has run or a save has set an address.
        /// </summary>
        public AddressModel GetModel()
        {
            return Model.Address;
        }
    }

    /// <summary>
    /// State shared by the fragment: Address is the address being edited and saved, and
    /// PrimaryAddress is only shown as the hint of the address field.
    /// </summary>
    public class AddressFragmentModel
    {
        public AddressModel Address { get; set; }

        public AddressModel PrimaryAddress { get; set; }
    }
}
