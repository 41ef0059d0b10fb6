/*
 * Collects the last sign-up step's data: the primary or delivery address and its route, card
 * number, expiry and billing postal code, locker PIN, building name and notes. The address is
 * either typed with server autocomplete or entered in a manual-entry dialog. Entered addresses are
 * resolved through the address service, falling back to an autocomplete search, and the accepted
 * result is held in CurrentAddressModel. For scheduled service, the validate-route button resolves
 * the address, finds a route from its coordinates, lets the user pick a multi-customer stop,
 * stores the route IDs in the shared model and then reveals the billing fields. Manual-entry
 * dialogs report back through OnActivityResult, which completes _taskManualType for whichever
 * method is awaiting it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel.DataAnnotations;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.Gms.Common;
using Android.Gms.Common.Apis;
using Android.Graphics;
using Android.OS;
using Android.Runtime;
using Android.Text;
using Android.Views;
using Android.Widget;
using Java.Interop;
using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Address;
using SPOT.Mobile.Client.Android.UI.Address.Adapter;
using SPOT.Mobile.Client.Android.UI.Dialogs;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Android.UI.Stores;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Validators;
using Square.TimesSquare;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using View = Android.Views.View;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
	/// <summary>
	/// Sign-up step fragment that also implements the Google API client connection and failure
	/// callbacks, whose handlers at the end of the class have empty bodies.
	/// </summary>
	public class SignUpPageServiceAlmostDoneFragment : SignUpPageFragment, GoogleApiClient.IConnectionCallbacks, GoogleApiClient.IOnConnectionFailedListener
	{
		/// <summary>
		/// Used by Validation only while manualAdressValidation is false, so an address the user
		/// accepted without a route skips these billing-info checks.
		/// </summary>
		private readonly SignUpBillingInfoModelValidator _validator = new SignUpBillingInfoModelValidator();

		// view fields
		private TextViewBase _signUpSelectServiceAlmostDoneTitle;

		private EditWithIcon _etSpecialInstructions;
		private EditWithIcon _etLockerPin;
		private Button _btnValidateRouteAddress;
		private View _llLocker;

		private EditText _etCreditCardNumber;
		private EditWithIcon _etCreditCardExpiration;
		private RelativeLayout _rlRouteService;
		private TextViewBase _tvRouteServiceType;
		private RelativeLayout _frameLockerPin;

		private EditWithIcon _etCreditCardBillingZip;
		private ImageView _ivCreditCardNumber;
		private global::Android.Support.V7.Widget.SwitchCompat _sCreditCardNotification;
		private ProgressBar _addressLoading;

		/// <summary>
		/// The address the user last picked, resolved or accepted, and the source for
		/// PrimaryAddress in SetModel and ValidateFragment. Address2 edits are copied into it as
		/// the user types. OnAddressChanged clears it when the text changes after a route was
		/// validated.
		/// </summary>
		private AddressModel CurrentAddressModel;
		private View _maskAddress;
		private RelativeLayout _rlAddress;

		/// <summary>
		/// Autocompletes through _addressAutoCompleteAdapter unless EnterAddressByComponents is
		/// set. In that case _maskAddress covers it and a tap opens the manual-entry dialog.
		/// </summary>
		private DelayAutoCompleteTextView _address;
		private EditWithIcon _etAddress2;
		private EditWithIcon _etBuildingName;
		/// <summary>
		/// Request code for the card-scanner activity; OnActivityResult tells it apart from the
		/// manual-address code by value.
		/// </summary>
		private readonly int _cardReaderRequestCode = 101;

		/// <summary>
		/// Target request code given to every AddressManuallyTypeDialog, so that dialog's result
		/// comes back through OnActivityResult under this code.
		/// </summary>
		private readonly int _manualAddressTypeRequestCode = 102;
		/// <summary>
		/// Fragment-manager tag used each time a manual-address dialog is shown.
		/// </summary>
		private readonly string _manualAddressTypeRequestType = "_manualAddressTypeRequestType";

		/// <summary>
		/// Starts as OnDemand, is flipped by tapping the route-service row and is overwritten from
		/// the saved billing info in RestoreFromModel.
		/// </summary>
		private RouteServiceType SelectedRouteService = RouteServiceType.OnDemand;
		/// <summary>
		/// Each caller that shows the manual-address dialog replaces this with a fresh source
		/// before awaiting it. OnActivityResult completes it with the entered address, or with null
		/// when the dialog result is not Ok.
		/// </summary>
		private TaskCompletionSource<AddressModel> _taskManualType;

		private AddressAutoCompleteAdapter _addressAutoCompleteAdapter;
		/// <summary>
		/// Computed in RestoreFromModel from the HideBuildingNameField setting and the service
		/// type. OnCreateView and EnableOrDisableBillingFields read whatever value it holds at the
		/// moment they run.
		/// </summary>
		private bool showBuildingNameField = false;

		/// <summary>
		/// Set true when the user goes on with an address that could not be resolved or assigned to
		/// a route. ValidateFragment then skips re-resolving, and Validation skips the billing-info
		/// validator. PerformRouteValidation resets it at its start.
		/// </summary>
		private bool manualAdressValidation = false;

		/// <summary>
		/// Inflates the layout, styles every field from Settings, picks autocomplete or
		/// manual-dialog address entry, wires the route toggle, input masks and validate button,
		/// and hides parts switched off by settings. Field values are not filled here;
		/// RestoreFromModel does that.
		/// </summary>
		public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
		{
			var layout = inflater.Inflate(Settings.Views.Signup.AlmostDoneLayoutID, container, false);
			var etSignUpSelectServiceAlmostDoneTitleContainer = layout.FindViewById<ViewGroup>(Settings.Views.Signup.AlmostDoneTitleLayoutID);
			_signUpSelectServiceAlmostDoneTitle = layout.FindViewById<TextViewBase>(Settings.Views.Signup.AlmostDoneTitleID);
			// The title is styled with empty text; RestoreFromModel later sets the real text with
			// the user's first name.
			_signUpSelectServiceAlmostDoneTitle.SetFrameworkLabelAttributes(Settings.Views.General.EmptyString, Settings.Views.General.ViewTitleFont, Settings.Views.General.PrimaryColor);
			layout.FindViewById<TextView>(Settings.Views.Signup.AlmostDoneAdditionalInformationTextLabelID).SetFrameworkLabelAttributes(Settings.Views.Signup.AdditionalInformationText, Settings.Views.General.MainSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);

			_addressLoading = layout.FindViewById<ProgressBar>(Settings.Views.Signup.AddressRouteValidationProgressBarLayoutID);
			_rlAddress = layout.FindViewById<RelativeLayout>(Settings.Views.Signup.AlmostDoneRLAddressContainerID);
			_address = (DelayAutoCompleteTextView)layout.FindViewById(Settings.Views.Signup.AlmostDoneAddressInputFieldID);
			_address.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.DeliveryAddressInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
			layout.FindViewById<ImageView>(Settings.Views.Signup.AlmostDoneAddressInputFieldIconID).SetImageBitmap(Settings.Views.General.InputFields.AddressInputFieldIcon.Bitmap());

			_rlRouteService = layout.FindViewById<RelativeLayout>(Settings.Views.Signup.AlmostDoneRouteValidationContainerID);
			// The route-service row is wired only when it is shown. When it is hidden,
			// _tvRouteServiceType stays null, and UpdateRouteServiceField checks for that.
			if (Settings.Views.Signup.HideRouteServiceField == false)
			{
				layout.FindViewById<ImageView>(Settings.Views.Signup.AlmostDoneRouteServiceInputFieldIconID).SetFrameworkImage(Settings.Views.General.InputFields.RouteServiceIcon);
				layout.FindViewById<TextViewBase>(Settings.Views.Signup.AlmostDoneRouteServiceInputFieldHintID).SetFrameworkLabelAttributes(Settings.Views.General.InputFields.RouteServiceHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor);
				_tvRouteServiceType = layout.FindViewById<TextViewBase>(Settings.Views.Signup.AlmostDoneRouteServiceInputFieldTextID);
				_tvRouteServiceType.SetFrameworkLabelAttributes(Settings.Views.Signup.RouteServiceOnDemandText, Settings.Views.General.ButtonAppearance.ButtonSmallFontBold, Settings.Views.General.PrimaryColor);

				_rlRouteService.Click += (sender, args) =>
				{
					// Tapping toggles between the two types: OnDemand becomes Scheduled, and any
					// other value becomes OnDemand.
					SelectedRouteService = SelectedRouteService == RouteServiceType.OnDemand ? RouteServiceType.Scheduled : RouteServiceType.OnDemand;
					UpdateRouteServiceField();
				};

				// Sets the label once so it matches the initial SelectedRouteService before any
				// tap.
				UpdateRouteServiceField();
			}
			else
			{
				_rlRouteService.Visibility = ViewStates.Gone;
			}

			_etSpecialInstructions = layout.FindViewById<EditWithIcon>(Settings.Views.Signup.AlmostDoneNotesInputFieldID);
			_etSpecialInstructions.SetFrameworkEditWithIconAttributes(Settings.Views.Profile.SpecialInstructionsInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

			_llLocker = layout.FindViewById(Settings.Views.Signup.AlmostDoneLockerContainerID);

			_etLockerPin = layout.FindViewById<EditWithIcon>(Settings.Views.Signup.AlmostDoneLockerInputFieldID);
			_etLockerPin.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.LockerPINIcon, Settings.Views.General.InputFields.LockerPINHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

			_etAddress2 = layout.FindViewById<EditWithIcon>(Settings.Views.Signup.AlmostDoneAddress2InputFieldID);
			if (Settings.Views.Signup.HideAddress2Field == true)
			{
				_etAddress2.Visibility = ViewStates.Gone;
			}
			else
			{
				_etAddress2.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.AddressInputFieldIcon, Settings.Views.General.InputFields.ApartmentInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
				// Keeps CurrentAddressModel.Address2 in step with the field, so resolving or
				// saving the address later keeps the apartment text.
				_etAddress2.EditText.TextChanged += (s, a) =>
				{
					if (CurrentAddressModel != null)
					{
						CurrentAddressModel.Address2 = _etAddress2.EditText.Text.ToString();
					}
				};
			}

			_etBuildingName = layout.FindViewById<EditWithIcon>(Settings.Views.Signup.AlmostDoneBuildingInputFileldID);
			if (showBuildingNameField)
			{
				_etBuildingName.Visibility = ViewStates.Gone;
			}
			else
			{
				_etBuildingName.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.AddressInputFieldIcon, Settings.Views.General.InputFields.BuildingNameInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
			}

			_etCreditCardNumber = layout.FindViewById<EditText>(Settings.Views.Signup.AlmostDoneCreditCardNumberInputFieldID);
			_etCreditCardNumber.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.CreditCardNumberInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
			layout.FindViewById<ImageView>(Settings.Views.Signup.AlmostDoneCreditCardNumberInputFieldIconID).SetImageBitmap(Settings.Views.General.InputFields.CreditCardNumberInputFieldIcon.Bitmap());

			_etCreditCardExpiration = layout.FindViewById<EditWithIcon>(Settings.Views.Signup.AlmostDonePaymentExpirationDateInputFieldID);
			_etCreditCardExpiration.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.CreditCardExpirationInputFieldIcon, Settings.Views.General.InputFields.CreditCardNumberExpirationInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

			// Reformats the expiry text on every change according to the locality's expiry mask.
			var creditCardDelegate = new EditMaskDelegate((string)Settings.System.Locality.CreditCardExpirationMask, EditMaskDelegate.EditMaskType.ExpireDate);
			_etCreditCardExpiration.EditText.TextChanged += creditCardDelegate.Delegate;

			_etCreditCardBillingZip = layout.FindViewById<EditWithIcon>(Settings.Views.Signup.AlmostDoneCreditCardBillingZipInputFieldID);
			_etCreditCardBillingZip.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.BillingPostalCodeInputFieldIcon, Settings.Views.General.InputFields.BillingPostalCodeInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
			// All postal-code masks from the locality settings are passed, so the delegate can
			// match whichever format the user types.
			var postalCodeDelegate = new EditMaskDelegate(Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value).ToArray(), EditMaskDelegate.EditMaskType.PostCode);
			_etCreditCardBillingZip.EditText.TextChanged += postalCodeDelegate.Delegate;

			// The numeric keyboard is used only when every configured postal-code mask is numeric;
			// otherwise the text keyboard is used.
			_etCreditCardBillingZip.EditText.InputType = Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value).ToArray().IsAllNumericMasks() ? InputTypes.ClassNumber : InputTypes.ClassText;

			_ivCreditCardNumber = layout.FindViewById<ImageView>(Settings.Views.Signup.AlmostDoneCreditCardCameraIconMenuID);
			_ivCreditCardNumber.SetFrameworkImage(Settings.Views.General.InputFields.CameraIcon);

			_sCreditCardNotification = layout.FindViewById<global::Android.Support.V7.Widget.SwitchCompat>(Settings.Views.Signup.AlmostDoneTextNotificationSwitchID);
			_sCreditCardNotification.SetFrameworkSelectedColor(Settings.Views.General.PrimaryColor);
			layout.FindViewById<TextView>(Settings.Views.Signup.AlmostDoneTextNotificationSwitchTextViewID).SetFrameworkLabelAttributes(Settings.Views.General.InputFields.TextNotificationSwitchCaption, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor);
			layout.FindViewById<ImageView>(Settings.Views.Signup.AlmostDoneTextNotificationSwitchIconID).SetImageBitmap(Settings.Views.General.InputFields.TextNotificationSwitchIcon.Bitmap());

			var notificationSeparator = layout.FindViewById(Settings.Views.Signup.AlmostDoneTextSwitchSeparatorID);
            // turning off, customer has no way of turning back on
            if (notificationSeparator != null)
            {
                notificationSeparator.Visibility = ViewStates.Gone;
                layout.FindViewById<ImageView>(Settings.Views.Signup.AlmostDoneTextNotificationSwitchIconID).Visibility = ViewStates.Gone;
                layout.FindViewById<TextView>(Settings.Views.Signup.AlmostDoneTextNotificationSwitchTextViewID).Visibility = ViewStates.Gone;
                _sCreditCardNotification.Visibility = ViewStates.Gone;
            }

			_frameLockerPin = layout.FindViewById<RelativeLayout>(Settings.Views.Signup.AlmostDoneLockerFramePinContainerID);


			_addressAutoCompleteAdapter = new AddressAutoCompleteAdapter(Activity);
			_maskAddress = layout.FindViewById<View>(Settings.Views.Signup.AlmostDoneAddressInputMask);

			// With autocomplete entry, picking a suggestion resolves it in OnAddressOnItemClick,
			// and editing the text runs OnAddressChanged. With component entry, the mask
			// intercepts taps and the text view is only used to show the result.
			if (!Settings.Views.Signup.EnterAddressByComponents)
			{
				_address.Adapter = _addressAutoCompleteAdapter;
				_address.SetLoadingIndicator(_addressLoading);
				// Suggestions are requested only after at least two characters are typed.
				_address.Threshold = 2;
				_address.ItemClick += OnAddressOnItemClick;
				_address.TextChanged += OnAddressChanged;

				_maskAddress.Visibility = ViewStates.Gone;
			}
			else
			{
				_maskAddress.Visibility = ViewStates.Visible;
				_maskAddress.Click += (s, a) =>
				{
					ShowAddressSelectDialog();
				};
			}

			_btnValidateRouteAddress = layout.FindViewById<Button>(Settings.Views.Signup.AlmostDoneRouteValidationButtonID);
			_btnValidateRouteAddress.SetFrameworkButtonAttributes(Settings.Views.Signup.ValidateRouteAddressButtonTitle, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

			// The validate button gets its handler only when the route needs an address and
			// address validation is on. RequestWrapper wraps the whole validation so its progress
			// and error handling apply.
			if (Settings.Views.Signup.RouteServiceRequireAddress && !Settings.Views.General.DisableAddressValidation)
			{
				_btnValidateRouteAddress.Click += async (s, e) =>
				{
					await RequestWrapper.ExecuteRequest(Activity, async helper => await PerformRouteValidation());
				};														 
			}
			else
			{
				_btnValidateRouteAddress.Visibility = ViewStates.Gone;
			}

			// With address validation off, no route step is needed, so the billing fields are
			// shown at once.
			if (Settings.Views.General.DisableAddressValidation)
			{
				this.EnableOrDisableBillingFields();
			}

			// Notes capitalise the first letter of each sentence.
			_etSpecialInstructions.EditText.InputType = InputTypes.ClassText | InputTypes.TextFlagCapSentences;

			return layout;
		}

		/// <summary>
		/// Shows the manual-entry dialog, prefilled from the given address, the current model or
		/// the typed text. It awaits the dialog's result, shows it, then resolves it. If resolving
		/// fails, it offers Continue, which accepts the unresolved address and runs completeAction,
		/// or Retry, which reopens this method with the same address and action.
		/// </summary>
		private async void ShowAddressSelectDialog(AddressModel address = null, Action completeAction = null)
		{
			if (address == null && CurrentAddressModel == null)
			{
				var onDemandDialog = AddressManuallyTypeDialog.NewInstance(_address.Text, _manualAddressTypeRequestCode);
				onDemandDialog.SetTargetFragment(this, _manualAddressTypeRequestCode);
				onDemandDialog.Show(FragmentManager, _manualAddressTypeRequestType);
			}
			else
			{
				var addr = address ?? CurrentAddressModel;
				var onDemandDialog = AddressManuallyTypeDialog.NewInstance(addr, _manualAddressTypeRequestCode);
				onDemandDialog.SetTargetFragment(this, _manualAddressTypeRequestCode);
				onDemandDialog.Show(FragmentManager, _manualAddressTypeRequestType);
			}

			// The source is created after Show. The result only comes back later through
			// OnActivityResult, so it exists by the time that runs.
			_taskManualType = new TaskCompletionSource<AddressModel>();
			address = await _taskManualType.Task;

			// A cancelled dialog yields null and leaves the current address and fields unchanged.
			if (address == null)
				return;

			// The entered address is shown right away, before the possibly slow resolve, and
			// without starting an autocomplete search.
			Activity.RunOnUiThread(() =>
			{
				_address.SetTextWithoutSearch(address?.ToString());
				_etAddress2.Text = address?.Address2;
			});

			var resolvedAddress = await ResolveAddress(address);

			if (resolvedAddress != null)
			{
				// The resolved model replaces the current one even if the fragment is no longer
				// visible; only the view updates need visibility.
				CurrentAddressModel = resolvedAddress;
				if (IsVisible)
				{
					Activity.RunOnUiThread(() =>
					{
						_address.SetTextWithoutSearch(CurrentAddressModel?.ToString());
						_etAddress2.Text = CurrentAddressModel?.Address2;
					});
				}
			}
			else
			{
				if (IsVisible)
				{
					DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
					{
						Title = Settings.Views.Signup.AddressInvalidMessageTitle,
						Text = Settings.Views.Signup.AddressInvalidMessageBody,
						ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.ContinueButtonCaption, (sender, d) =>
						{
							d.Dismiss();
							// Continue keeps the unresolved, user-typed address as the current
							// model.
							CurrentAddressModel = address;
							_address.SetTextWithoutSearch(CurrentAddressModel?.ToString());
							_etAddress2.Text = CurrentAddressModel?.Address2;
							if (completeAction != null)
								completeAction();
						}),
						NegativeButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.RetryButtonCaption, (sender, d) =>
						{
							d.Dismiss();
							// Retry reopens the dialog prefilled with the rejected address and
							// carries completeAction into the next attempt.
							ShowAddressSelectDialog(address, completeAction);
						})
					}, Context).Show();
				}
			}
		}

		/// <summary>
		/// Returns a server-checked version of address with the caller's Address2 reapplied. A
		/// result with an empty Address1 is ignored, so the input address comes back unchanged. If
		/// CheckAddress throws, the address string is searched through ResolveAddressLocal instead.
		/// withProgress chooses whether RequestWrapper runs the work or exceptions are swallowed
		/// here.
		/// </summary>
		private async Task<AddressModel> ResolveAddress(AddressModel address, bool withProgress = true)
		{
			// Address2 is saved up front because the address variable is replaced by the server
			// result, and the typed apartment text is put back on it.
			var address2 = address.Address2;
			var task = new TaskCompletionSource<AddressModel>();

			var action = new Func<Task>(async () =>
			{
				try
				{
					// The list filters out results without Address1 before choosing; one usable
					// result is taken directly.
					var addressList = new List<AddressModel>();

					var resolvedAddress = await VELRENIAApp.Services.Address.CheckAddress(address, true);
					addressList.Add(resolvedAddress);

					if (addressList != null)
					{
						if (addressList.Any(m => !string.IsNullOrEmpty(m.Address1)))
						{
							addressList = addressList.Where(m => !string.IsNullOrEmpty(m.Address1)).ToList();

							if (addressList.Count == 1)
							{
								address = addressList.First();
							}
							else
							{
								var addressSelector = new TaskCompletionSource<AddressModel>();
								// Several candidates are offered by their Address1 text, and the
								// chosen index completes addressSelector.
								ProfileAddressDialog.CreateDialog(addressList.Select(model => model.Address1).ToList(), Activity, Settings.Views.Profile.AddressSelectMessage, (i) =>
								{
									addressSelector.TrySetResult(addressList[i]);
								}).Show();

								address = await addressSelector.Task;
							}
						}
					}

					if (address != null)
					{
						address.Address2 = address2;
					}

					// The result goes into the outer source, so ResolveAddress returns it
					// whichever way the action was run.
					task.TrySetResult(address);
				}
				catch (Exception)
				{
					// Fallback: the address is turned into its string form and resolved through an
					// autocomplete search, again keeping the caller's Address2.
					address = await this.ResolveAddressLocal(address.ToString());
					if (address != null)
					{
						address.Address2 = address2;
					}
					task.TrySetResult(address);

				}
			});

			// The progress variant lets RequestWrapper handle anything the action throws. The
			// quiet variant is used from PerformRouteValidation, which shows its own progress and
			// dialogs.
			if (withProgress)
			{
				await RequestWrapper.ExecuteRequest(Activity, async helper => await action());
			}
			else
			{
				try
				{
					await action();
				}
				catch (Exception)
				{
				}
			}

			return await task.Task;
		}

		/// <summary>
		/// Searches the address service's autocomplete with the string. Any exception shows a
		/// dialog and returns null, and no matches also gives null. One match is resolved to a full
		/// model through AddressHelper. Several matches let the user pick one, and that entry's own
		/// Address is returned without further resolution.
		/// </summary>
		private async Task<AddressModel> ResolveAddressLocal(string addressString)
		{
			AddressModel address = null;
			AddressAutocomplete[] addresses = null;

			// The catch blocks only show dialogs; this flag makes the method return null after any
			// of them.
			bool isExcaptionWasHandled = false;

			try
			{
				var result = await VELRENIAApp.Services.Address.GetAutocomplete(addressString);
				addresses = result;
			}
			catch (SPOTAPINetworkConnectException)
			{
				isExcaptionWasHandled = true;
				DialogHelper.ShowAlertOfflineDialog(Activity);
			}
			catch (System.Net.WebException)
			{
				isExcaptionWasHandled = true;
				DialogHelper.ShowAlertOfflineDialog(Activity);
			}
			catch (Exception ex)
			{
				isExcaptionWasHandled = true;
				DialogHelper.ShowAlertDialog(ex.Message, Activity);
			}

			if (isExcaptionWasHandled)
			{
				return null;
			}

			if (addresses != null && addresses.Any())
			{
				if (addresses.Length == 1)
				{
					address = await global::SPOT.Mobile.Client.Android.Code.AddressHelper.ResolveAddress(addresses.First());
				}
				else
				{
					var addressSelector = new TaskCompletionSource<AddressModel>();
					ProfileAddressDialog.CreateDialog(addresses.Select(model => model.ToString()).ToList(), Activity, Settings.Views.Profile.AddressSelectMessage, (i) =>
					{
						addressSelector.TrySetResult(addresses[i].Address);
					}).Show();

					address = await addressSelector.Task;
				}
			}

			return address;
		}

		/// <summary>
		/// Shows the text for the current SelectedRouteService. It does nothing when the row is
		/// hidden or its label was never looked up.
		/// </summary>
		private void UpdateRouteServiceField()
		{
			if (Settings.Views.Signup.HideRouteServiceField == false && _tvRouteServiceType != null)
			{
				if (SelectedRouteService == RouteServiceType.OnDemand)
				{
					_tvRouteServiceType.Text = Settings.Views.Signup.RouteServiceOnDemandText;
				}
				else
				{
					_tvRouteServiceType.Text = Settings.Views.Signup.RouteServiceScheduledText;
				}
			}
		}

		/// <summary>
		/// Event adapter that forwards the autocomplete click to the async handler.
		/// </summary>
		private void OnAddressOnItemClick(object sender, AdapterView.ItemClickEventArgs e)
		{
			AddressOnItemClick(e);
		}

		/// <summary>
		/// Puts the chosen suggestion's text in the box without a new search, resolves it to a full
		/// model inside RequestWrapper, and stores it as both PrimaryAddress and
		/// CurrentAddressModel with Address2 taken from its field. Focus then moves to the first
		/// visible field of notes, locker PIN and card number, or leaves the address box if none is
		/// visible.
		/// </summary>
		private async void AddressOnItemClick(AdapterView.ItemClickEventArgs args)
		{
			var result = _addressAutoCompleteAdapter[args.Position];
			_address.SetTextWithoutSearch(result.ToString());

			await RequestWrapper.ExecuteRequest(Activity, async helper =>
			{
				model.BillingInfo.PrimaryAddress = await global::SPOT.Mobile.Client.Android.Code.AddressHelper.ResolveAddress(result);
			});

			model.BillingInfo.PrimaryAddress.Address2 = _etAddress2.Text.ToString();
			this.CurrentAddressModel = model.BillingInfo.PrimaryAddress;
			// The text is replaced again with the resolved model's string form, which may differ
			// from the suggestion text.
			_address.SetTextWithoutSearch(model.BillingInfo.PrimaryAddress.ToString());
			
			if (_etSpecialInstructions.Visibility == ViewStates.Visible)
			{
				_etSpecialInstructions.RequestFocus();
			}
			else if (_llLocker.Visibility == ViewStates.Visible)
			{
				_etLockerPin.RequestFocus();
			}
			else if (_etCreditCardNumber.Visibility == ViewStates.Visible)
			{
				_etCreditCardNumber.RequestFocus();
			}
			else
			{
				_address.ClearFocus();
			}
		}

		/// <summary>
		/// Runs on every text change, but acts only after a route was validated and when the text
		/// no longer matches the current model. Example: after validating a street address, typing
		/// one more character clears the address and all route IDs, shows the validate button again
		/// and hides the billing fields until the route is validated again.
		/// </summary>
		private void OnAddressChanged(object sender, TextChangedEventArgs e)
		{
			if (model.RouteValidated && _address.Text != CurrentAddressModel?.ToString())
			{
				model.BillingInfo.PrimaryAddress = null;
				this.CurrentAddressModel = null;

				model.RouteID = Guid.Empty;
				model.RouteStoreID = Guid.Empty;
				// The cleared route IDs are stored before the validated flag is reset. SaveModel
				// then runs after the flag is cleared.
				this._sharedPreference.SetModel(model);

				this.SetValidationButton(true);
				this.EnableOrDisableBillingFields(false);
				model.RouteValidated = false;
				this.SaveModel();
			}
		}

		/// <summary>
		/// Resolves the current address quietly; on failure it leads the user through manual entry.
		/// It then gets the failed-assignment rule, looks up the route at the address's coordinates
		/// and stores the route outcome in the model. It ends with one of three dialogs: stop
		/// picker, route confirmation, or no-route notice. Network errors offer to rerun the whole
		/// method, and other API errors are shown as outside the delivery area.
		/// </summary>
		private async Task PerformRouteValidation()
		{
			try
			{
				manualAdressValidation = false;
				AddressModel address = null;

				bool isExcaptionWasHandled = false;

				// With no current model nothing is resolved, and address stays null, which leads
				// straight to the manual-entry path below.
				if (this.CurrentAddressModel != null)
				{
					try
					{
						address = await this.ResolveAddress(this.CurrentAddressModel, false);
					}
					catch (SPOTAPINetworkConnectException)
					{
						isExcaptionWasHandled = true;
						DialogHelper.ShowAlertOfflineDialog(Activity);
					}
					catch (System.Net.WebException)
					{
						isExcaptionWasHandled = true;
						DialogHelper.ShowAlertOfflineDialog(Activity);
					}
					catch (Exception ex)
					{
						isExcaptionWasHandled = true;
						DialogHelper.ShowAlertDialog(ex.Message, Activity);
					}
				}

                // The outer flow waits on task. The OK button opens manual entry, resolves what is
                // entered and completes task with the resolved address or null.
                if (address == null && !isExcaptionWasHandled)
				{
					var task = new TaskCompletionSource<AddressModel>();

					DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
							{
								Title = Settings.Views.Signup.AddressInvalidMessageTitle,
								Text = Settings.Views.General.AlertsErrors.AddressUnresolvedError,
								ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption, async (object sender, Dialog d) =>
								{
									d.Dismiss();

									var onDemandDialog = AddressManuallyTypeDialog.NewInstance(_address.Text, _manualAddressTypeRequestCode);
									onDemandDialog.SetTargetFragment(this, _manualAddressTypeRequestCode);
									onDemandDialog.Show(FragmentManager, _manualAddressTypeRequestType);

									_taskManualType = new TaskCompletionSource<AddressModel>();
									// This waits inside the OK handler for the manual-entry result
									// delivered by OnActivityResult.
									address = await _taskManualType.Task;

									if (address == null)
										return;

									var resolvedAddress = await this.ResolveAddress(address, false);

									if (resolvedAddress == null)
									{
										// The address is copied into its own local so the Continue
										// and Retry buttons below capture a value that is not
										// reassigned.
										var addressTemp = address;

										DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
										{
											Title = Settings.Views.Signup.AddressInvalidMessageTitle,
											Text = Settings.Views.Signup.AddressInvalidMessageBody,
											ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.ContinueButtonCaption, (sender2, d2) =>
											{
												d2.Dismiss();
												CurrentAddressModel = addressTemp;
												_address.SetTextWithoutSearch(CurrentAddressModel?.ToString());
												_etAddress2.Text = CurrentAddressModel?.Address2;
												// Continue accepts the unresolved address without a
												// route, sets the manual flag so ValidateFragment
												// keeps it as is, and advances the activity
												// directly.
												manualAdressValidation = true;
												((SignUpActivity)Activity).OnNextClick();
											}),
											NegativeButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.RetryButtonCaption, (sender2, d2) =>
											{
												d2.Dismiss();
												// Retry goes through ShowAddressSelectDialog; its
												// completion action also sets the manual flag and
												// advances the activity.
												ShowAddressSelectDialog(addressTemp, () =>
												{
													manualAdressValidation = true;
													((SignUpActivity)Activity).OnNextClick();
												});
											})
										}, Context).Show();

										// Null ends the outer validation here; the Continue and
										// Retry buttons carry the flow on by themselves.
										task.TrySetResult(null);
									}
									else
									{
										// The typed Address2 is moved onto the resolved model,
										// which replaces the typed one.
										var address2 = address.Address2;
										address = resolvedAddress;
										address.Address2 = address2;

										task.TrySetResult(address);
									}
								})
							}, Context).Show();

					address = await task.Task;
					if (address == null)
						return;
				}

				if (address == null)
				{
					if (!isExcaptionWasHandled)
					{
						DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
						{
							Title = Settings.Views.Signup.AddressInvalidMessageTitle,
							Text = Settings.Views.Signup.AddressInvalidMessageBody,
							ActiveButton = new DialogHelper.DialogHelperButtonArgs() { OnClick = (o, dialog) => { dialog.Dismiss(); } }
						}, Activity);
					}
					return;
				}
				else
				{

					// From here on, the resolved address is the current one, and the views show it
					// without an autocomplete search.
					CurrentAddressModel = address;
					_address.SetTextWithoutSearch(CurrentAddressModel?.ToString());
					_etAddress2.Text = address?.Address2;
				}

				var customerService = VELRENIAApp.Services.Customer;

				// The route is found only from the resolved coordinates, so an address without
				// them gives no route.
				var location = new GeoLocation { Latitude = address.Latitude, Longitude = address.Longitude };
				// The rule for a failed route lookup is fetched first, so the branch below knows
				// whether a missing route is acceptable.
				var failedRouteAssignmentMethod = await this.GetFailedRouteAssignmentMethod();
				var routeInfo = await ResolveRoute(location);

				// No route: under the pending-status or no-assignment rules the address counts as
				// validated with empty route IDs. Under the default-route rule, an outside-area
				// dialog is shown and validation stops.
				if (routeInfo == null)
				{
					if (failedRouteAssignmentMethod == FailedRouteAssignmentMethod.SetPendingRouteStatus ||
						failedRouteAssignmentMethod == FailedRouteAssignmentMethod.NoRouteAssignment)
					{
						model.RouteID = Guid.Empty;
						model.RouteStoreID = Guid.Empty;
						model.RouteStopID = Guid.Empty;
						model.RouteValidated = true;
						model.RouteMultiStops = null;
					}
					else
					{
						DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
						{
							Title = Settings.Views.Signup.AddressOutsideDeliveryAreaMessageTitle,
							Text = Settings.Views.Signup.AddressOutsideDeliveryAreaMessageBody,
							ActiveButton = new DialogHelper.DialogHelperButtonArgs() { OnClick = (o, dialog) => { dialog.Dismiss(); } }
						}, Activity);
						return;
					}
				}
				else
				{
					model.RouteID = routeInfo.RouteID;
					model.RouteStoreID = routeInfo.RouteStoreID;
					// The stops sharing this address are fetched; RouteStopID stays empty until
					// the user picks one in the dialog below.
					model.RouteMultiStops = await RetrieveMultiCustomerStops(address);
					model.RouteStopID = Guid.Empty;
					model.RouteValidated = true;
				}

				// The route result is stored in the shared preferences before any confirmation
				// dialog, so it survives whichever button the user presses.
				this._sharedPreference.SetModel(model);

				// Runs after the user confirms: hides the validate button, reveals the billing
				// fields and moves focus to the notes field.
				Action completionHandler = () =>
				{
					this.SetValidationButton(false);
					this.EnableOrDisableBillingFields(true);
					_etSpecialInstructions.RequestFocus();
				};

				// Three outcomes. A route with shared stops opens the stop picker. A route alone
				// shows a confirmation. No route, when accepted by the rule above, shows a notice
				// whose OK sets the manual flag and advances the activity.
				if (model.RouteID != Guid.Empty && model.RouteMultiStops?.Any() == true)
				{
					Action addressValidHandler = () =>
					{
						DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
						{
							Title = Settings.Views.Signup.MultiStopAddressValidMessageTitle,
							Text = Settings.Views.Signup.MultiStopAddressValidMessageBody,
							ActiveButton = new DialogHelper.DialogHelperButtonArgs
							{
								Text = Settings.Views.General.Buttons.OKButtonCaption,
								OnClick = (sender, dialog) =>
									{
										dialog.Dismiss();
										completionHandler();
									}
							}
						}, Context).Show();
					};

					// Declared first and assigned by CreateDialog so the OK handler can read the
					// selection from the very dialog it belongs to.
					MultiCustomerStopDialog addressDialog = null;

					addressDialog = MultiCustomerStopDialog.CreateDialog(Context, new MultiCustomerStopDialog.MultiAdressStopArgs
					{
						Title = Settings.Views.Signup.MultiStopAddressConfirmMessageTitle,
						Message = Settings.Views.Signup.MultiStopAddressConfirmMessageBody,
						Items = model.RouteMultiStops,
						ActiveButton = new DialogHelper.DialogHelperButtonArgs()
						{
							Text = Settings.Views.General.Buttons.OKButtonCaption,
							OnClick = (sender, dialog) =>
							{
								var selectedItem = addressDialog.GetSelectedItem();
								model.RouteStopID = selectedItem.RouteStopID;
								// The chosen stop's text becomes the building name, both in the
								// model and in its field.
								model.BillingInfo.BuildingName = selectedItem.ToString();
								_etBuildingName.Text = model.BillingInfo.BuildingName;

								dialog.Dismiss();
								addressValidHandler();
							}
						},
						NegativeButton = new DialogHelper.DialogHelperButtonArgs()
						{
							Text = Settings.Views.General.Buttons.CancelButtonCaption,
							OnClick = (sender, dialog) =>
							{
								// Cancel keeps the validated route but records no stop.
								model.RouteStopID = Guid.Empty;
								dialog.Dismiss();
								addressValidHandler();
							}
						}
					});

					addressDialog.Show();
				}
				else if (model.RouteID != Guid.Empty)
				{
					DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
					{
						Title = Settings.Views.Signup.RouteAddressValidMessageTitle,
						Text = Settings.Views.Signup.RouteAddressValidMessageBody,
						ActiveButton = new DialogHelper.DialogHelperButtonArgs()
						{
							OnClick = (object o, Dialog dialog) =>
							{
								dialog.Dismiss();
								completionHandler();
							}
						}
					}, Activity);

					return;
				}
				else
				{
					DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
					{
						Title = Settings.Views.Signup.AddressUnableAssignDeliveryAreaTitle,
						Text = Settings.Views.Signup.AddressUnableAssignDeliveryAreaBody,
						DefaultButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption, (object o, Dialog dialog) =>
							 {
								 dialog.Dismiss();
								 manualAdressValidation = true;
								 ((SignUpActivity)Activity).OnNextClick();
							 })
					}, Activity);
				}
			}
			catch (SPOTAPINetworkConnectException)
			{
				DialogHelper.ShowAlertOfflineDialog(Activity, async () => await PerformRouteValidation());
			}
			catch (SPOTAPIException)
			{
				DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
				{
					Title = Settings.Views.Signup.AddressOutsideDeliveryAreaMessageTitle,
					Text = Settings.Views.Signup.AddressOutsideDeliveryAreaMessageBody,
					ActiveButton = new DialogHelper.DialogHelperButtonArgs() { OnClick = (o, dialog) => { dialog.Dismiss(); } }
				}, Activity);
			}
			catch (Exception ex)
			{
				DialogHelper.ShowAlertDialog(ex.Message, Activity);
			}
		}

		/// <summary>
		/// Maps the server's sign-up setting text to a rule, ignoring case. Example: "Use Default
		/// Route" gives UseDefaultRoute. A null or unrecognised value keeps the
		/// SetPendingRouteStatus default.
		/// </summary>
		private async Task<FailedRouteAssignmentMethod> GetFailedRouteAssignmentMethod()
		{
			var failedRouteAssignmentMethod = FailedRouteAssignmentMethod.SetPendingRouteStatus;

			var customerConnectSettings = await this.GetCustomerConnectSettings();
			// A missing Signup section is replaced by an empty settings object, so the comparisons
			// see a null value and the default rule holds.
			var signupSettings = customerConnectSettings.Signup ?? new GetSettingsReturnObject_SignupSetting();

			if (String.Compare(signupSettings?.FailedAutomaticRouteAssignment, "use default route", true) == 0)
				failedRouteAssignmentMethod = FailedRouteAssignmentMethod.UseDefaultRoute;
			else if (String.Compare(signupSettings?.FailedAutomaticRouteAssignment, "set pending route status", true) == 0)
				failedRouteAssignmentMethod = FailedRouteAssignmentMethod.SetPendingRouteStatus;
			else if (String.Compare(signupSettings?.FailedAutomaticRouteAssignment, "no route assignment", true) == 0)
				failedRouteAssignmentMethod = FailedRouteAssignmentMethod.NoRouteAssignment;

			return failedRouteAssignmentMethod;
		}

		/// <summary>
		/// Loads the customer settings through a callback inside RequestWrapper; a response without
		/// settings becomes an empty settings object.
		/// </summary>
		private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
		{
			GetSettingsReturnObject_CustomerConnectSettings settings = null;

			await RequestWrapper.ExecuteRequest(Activity, async helper =>
			{
				await VELRENIAApp.Services.Customer.GetSettings(response => { settings = response?.CustomerConnectSettings; });
				if (settings == null)
				{
					settings = new GetSettingsReturnObject_CustomerConnectSettings();
				}
			});

			return settings;
		}

		/// <summary>
		/// Returns the route for a location. An API error is treated as no route and returns null.
		/// A network-connect error is rethrown so PerformRouteValidation can offer its offline
		/// retry.
		/// </summary>
		private async Task<RouteInfo> ResolveRoute(GeoLocation location)
		{
			var routeInfoSelector = new TaskCompletionSource<RouteInfo>();

			if (!GeoLocation.IsNullOrEmpty(location))
			{
				try
				{
					routeInfoSelector.TrySetResult(await VELRENIAApp.Services.Customer.GetRouteInfo(location));
				}
				catch (SPOTAPINetworkConnectException ex)
				{
					throw ex;
				}
				catch (SPOTAPIException)
				{
					routeInfoSelector.TrySetResult(null);
				}
			}

			return await routeInfoSelector.Task;
		}

		/// <summary>
		/// Returns null for a null address. Otherwise it returns the stops the service reports for
		/// the address, or an empty array when the callback gives none.
		/// </summary>
		private async Task<MultiCustomerStop[]> RetrieveMultiCustomerStops(AddressModel address)
		{
			if (address != null)
			{
				MultiCustomerStop[] multiCustomerStops = null;

				await RequestWrapper.ExecuteRequest(Activity, async helper =>
				{
					await VELRENIAApp.Services.Customer.RetrieveMultiCustomerStopsByAddress(address, result => multiCustomerStops = result?.ToArray());
				});

				return multiCustomerStops ?? new MultiCustomerStop[] { };
			}

			return null;
		}

		/// <summary>
		/// Shows or hides the validate-route button; hidden views take no layout space.
		/// </summary>
		private void SetValidationButton(bool enabled)
		{
			if (enabled)
			{
				_btnValidateRouteAddress.Visibility = ViewStates.Visible;
			}
			else
			{
				_btnValidateRouteAddress.Visibility = ViewStates.Gone;
			}
		}

		/// <summary>
		/// Shows or hides every billing field together. The address container is always shown, and
		/// Address2 follows its setting. For scheduled service the address inputs are disabled
		/// while billing is enabled, so a validated route cannot be changed without revalidating.
		/// Building name, notes and the route row also depend on service type, as shown below.
		/// </summary>
		private void EnableOrDisableBillingFields(bool enable = true)
		{
			_rlAddress.Visibility = ViewStates.Visible;
			if (Settings.Views.Signup.HideAddress2Field == true)
			{
				_etAddress2.Visibility = ViewStates.Gone;
			}
			else
			{
				_etAddress2.Visibility = ViewStates.Visible;
			}

			var viewState = enable ? ViewStates.Visible : ViewStates.Gone;

			if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled)
			{
				_maskAddress.Enabled = !enable;
				_address.Enabled = !enable;
				_etAddress2.EditText.Enabled = !enable;
			}

			_etCreditCardExpiration.Visibility = viewState;
			_etCreditCardNumber.Visibility = viewState;
			_etLockerPin.Visibility = viewState;
			// The building name is shown only when the field is allowed and a name is already set,
			// for example one copied from a chosen stop.
			_etBuildingName.Visibility = showBuildingNameField && !string.IsNullOrEmpty(model.BillingInfo.BuildingName) ? viewState : ViewStates.Gone;
			// The building name can be edited only for scheduled service.
			_etBuildingName.Editable = model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled;

			if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.OnDemand)
			{
				_etSpecialInstructions.Visibility = ViewStates.Gone;
			}
			else
			{
				_etSpecialInstructions.Visibility = viewState;
			}

			_etCreditCardBillingZip.Visibility = viewState;
			_etCreditCardExpiration.Visibility = viewState;
			_frameLockerPin.Visibility = viewState;

			if (Settings.Views.Signup.HideRouteServiceField || model.ServiceSelector.CleaningServiceType != CleaningServiceType.Scheduled)
			{
				_rlRouteService.Visibility = ViewStates.Gone;
			}
			else
			{
				_rlRouteService.Visibility = viewState;
			}

			// The benefits view is looked up on the hosting activity rather than in this
			// fragment's layout.
			Activity.FindViewById(Settings.Views.Signup.AlmostDoneBenefitsID).Visibility = viewState;
		}

		/// <summary>
		/// Fills the fields from model.BillingInfo, sets the title and building-name rule, then
		/// decides whether the route step is pending. Example: scheduled service, route not yet
		/// validated, RouteServiceRequireAddress on gives a visible validate button and hidden
		/// billing fields. Every other case hides the button and shows the fields.
		/// </summary>
		protected override void RestoreFromModel()
		{
			var billingInfo = model.BillingInfo;

			_etCreditCardExpiration.Text = billingInfo.CardExpiration;
			_etCreditCardNumber.Text = billingInfo.CardNumber;
			_etCreditCardBillingZip.Text = billingInfo.PostalCode;
			_sCreditCardNotification.Checked = billingInfo.TextNotification;
			_etLockerPin.Text = billingInfo.LockerPin;
			_etBuildingName.Text = billingInfo.BuildingName;
			_etSpecialInstructions.Text = billingInfo.Notes;
			SelectedRouteService = billingInfo.RouteService;

			UpdateRouteServiceField();

			// The upper-cased first name is placed into the title format, and the same name with a
			// leading comma is passed to SetBoldPartText to embolden that part.
			var title = string.Format(Settings.Views.Signup.AlmostDoneTitle, model.UserInfo.FirstName.ToUpper());

			_signUpSelectServiceAlmostDoneTitle.SetText(title, TextView.BufferType.Normal);
			_signUpSelectServiceAlmostDoneTitle.SetBoldPartText(", " + model.UserInfo.FirstName.ToUpper());

			// Set before EnableOrDisableBillingFields below reads it: the building name is allowed
			// for responsive and scheduled service unless hidden by settings.
			showBuildingNameField = !Settings.Views.Signup.HideBuildingNameField && (model.ServiceSelector.CleaningServiceType == CleaningServiceType.Responsive || model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled);

			if (!Settings.Views.General.DisableAddressValidation)
			{
				if (model.RouteValidated && model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled)
				{
					SetValidationButton(false);
					EnableOrDisableBillingFields(true);
				}
				else if (model.ServiceSelector.CleaningServiceType != CleaningServiceType.Scheduled)
				{
					SetValidationButton(false);
					EnableOrDisableBillingFields(true);
				}
				else if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled)
				{
					if (Settings.Views.Signup.RouteServiceRequireAddress && !Settings.Views.General.DisableAddressValidation)
					{
						SetValidationButton(true);
						EnableOrDisableBillingFields(false);
					}
					else
					{
						SetValidationButton(false);
						EnableOrDisableBillingFields(true);
					}
				}
			}
			else
			{
				SetValidationButton(false);
				EnableOrDisableBillingFields(true);
			}

			// Puts the saved primary address into the box and CurrentAddressModel without starting
			// an autocomplete search.
			SetPrimaryAddress(billingInfo);

			// Notes are hidden again for on-demand service, whatever the branch above chose.
			if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.OnDemand)
			{
				_etSpecialInstructions.Visibility = ViewStates.Gone;
			}

			// The address hint names a delivery address for scheduled service and a primary
			// address otherwise.
			if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled)
			{
				_address.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.DeliveryAddressInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
			}
			else
			{
				_address.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.PrimaryAddressInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
			}

			if (Settings.Views.Signup.HideRouteServiceField || model.ServiceSelector.CleaningServiceType != CleaningServiceType.Scheduled)
			{
				_rlRouteService.Visibility = ViewStates.Gone;
			}

			// The locker section is shown only for responsive service.
			_llLocker.Visibility = model.ServiceSelector.CleaningServiceType == CleaningServiceType.Responsive ? ViewStates.Visible : ViewStates.Gone;
		}

		/// <summary>
		/// Shows the saved address, or an empty box when there is none, and makes it the current
		/// model.
		/// </summary>
		private void SetPrimaryAddress(SignUpBillingInfoModel billingInfo)
		{
			_address.SetTextWithoutSearch(billingInfo.PrimaryAddress?.ToString() ?? string.Empty);
			_etAddress2.Text = billingInfo.PrimaryAddress?.Address2;

			CurrentAddressModel = billingInfo.PrimaryAddress;
		}

		/// <summary>
		/// Rebuilds BillingInfo from the fields, so any property not listed here starts at the
		/// default of a new object. Dashes are stripped from the card number, for example
		/// "4111-1111" becomes "41111111". DeliveryAddress is always null.
		/// </summary>
		protected override void SetModel()
		{
			model.BillingInfo = new SignUpBillingInfoModel()
			{
				PrimaryAddress = CurrentAddressModel,
				DeliveryAddress = null,
				CardExpiration = _etCreditCardExpiration.Text,
				CardNumber = _etCreditCardNumber.Text.Replace("-", ""),
				PostalCode = _etCreditCardBillingZip.Text,
				TextNotification = _sCreditCardNotification.Checked,
				LockerPin = _etLockerPin.Text,
				Notes = _etSpecialInstructions.Text,
				RouteService = SelectedRouteService,
				BuildingName = _etBuildingName.Text
			};
		}

		/// <summary>
		/// Wires the card-scan icon. For scheduled service with a saved address, asks whether to
		/// reuse it. Yes writes the address through plain Text assignment, so TextChanged handlers
		/// such as OnAddressChanged run; No clears both address fields.
		/// </summary>
		public override void OnViewCreated(View view, Bundle savedInstanceState)
		{
			base.OnViewCreated(view, savedInstanceState);
			_ivCreditCardNumber.Click += IvCreditCardNumberOnClick;

			if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled && model.BillingInfo.PrimaryAddress != null)
			{
				DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
				{
					Title = Settings.Views.Signup.ConfirmRouteAddressMessageTitle,
					Text = Settings.Views.Signup.ConfirmRouteAddressMessageBody,
					ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.YesButtonCaption, (o, dialog) =>
				{
					dialog.Dismiss();

					_address.Text = model.BillingInfo.PrimaryAddress?.ToString();
					_etAddress2.Text = model.BillingInfo.PrimaryAddress?.Address2;

				}),
					NegativeButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.NoButtonCaption, (o, dialog) =>
				   {
					   dialog.Dismiss();

					   _address.Text = string.Empty;
					   _etAddress2.Text = string.Empty;
				   })
				}, Activity);
			}
		}

		/// <summary>
		/// Unless the manual flag is set, re-resolves the current address through AddressHelper. If
		/// that fails with an error, an unresolved-address result is returned. If it finds nothing,
		/// the manual-entry dialog is shown and awaited, and an empty answer also returns that
		/// error. The address is then written to the model, the card token is cleared and
		/// Validation runs.
		/// </summary>
		public override async Task<SubmitResult> ValidateFragment()
		{
			AddressModel address = null;

			if (!manualAdressValidation)
			{
				bool isExcaptionWasHandled = false;

				await RequestWrapper.ExecuteRequest(Activity, async helper =>
				{
					address = await global::SPOT.Mobile.Client.Android.Code.AddressHelper.ResolveAddress(this.CurrentAddressModel.ToString());
					if (address != null)
					{
						address.Address2 = this.CurrentAddressModel.Address2;
					}
				},
				new RequestWrapper.ExceptionHandler((exception) =>
				{
					isExcaptionWasHandled = true;
					DialogHelper.ShowAlertDialog(exception.Message, Activity);
				})
				{
					OfflineExceptionAction = (exception) =>
					{
						isExcaptionWasHandled = true;
						DialogHelper.ShowAlertOfflineDialog(Activity);
					}
				}
				);

				// A failed request already showed its own dialog; the returned result only blocks
				// moving on.
				if (isExcaptionWasHandled)
				{
					return new SubmitResult(new ModelValidationResult(Settings, new List<ValidationResult>() { new ValidationResult(Settings.Views.General.AlertsErrors.AddressUnresolvedError) }));
				}

				if (address == null)
				{
					var onDemandDialog = AddressManuallyTypeDialog.NewInstance(_address.Text, _manualAddressTypeRequestCode);
					onDemandDialog.SetTargetFragment(this, _manualAddressTypeRequestCode);
					onDemandDialog.Show(FragmentManager, _manualAddressTypeRequestType);

					_taskManualType = new TaskCompletionSource<AddressModel>();
					address = await _taskManualType.Task;
				}

				if (address == null)
				{
					return new SubmitResult(new ModelValidationResult(Settings, new List<ValidationResult>() { new ValidationResult(Settings.Views.General.AlertsErrors.AddressUnresolvedError) }));
				}

				// The typed Address2 is carried onto the newly resolved address before it becomes
				// the current one.
				address.Address2 = this.CurrentAddressModel.Address2;
				this.CurrentAddressModel = address;
			}
			else
			{
				// With the manual flag set, the address the user accepted is used unchanged.
				address = this.CurrentAddressModel;
			}

			_address.SetTextWithoutSearch(address?.ToString());
			_etAddress2.Text = address?.Address2;

			model.BillingInfo.PrimaryAddress = address;
			model.BillingInfo.BuildingName = _etBuildingName.Text;

			model.BillingInfo.PrimaryAddress = address;
			model.BillingInfo.BuildingName = _etBuildingName.Text;
			// The card token is reset each time this step validates.
			model.BillingInfo.CardToken = string.Empty;

			var result = Validation();
			var hasPrimaryAdress = model.BillingInfo.PrimaryAddress != null;

			var validationResult = new ModelValidationResult(Settings, result);
			if ((!validationResult.IsValid || hasPrimaryAdress) && !Settings.Views.General.DisableAddressValidation)
			{
				return new SubmitResult(validationResult);
			}

			// The model is saved to the shared preferences only on the path that returns a valid
			// result.
			_sharedPreference.SetModel(model);

			return new SubmitResult(ModelValidationResult.CreateValidResult());
		}

		/// <summary>
		/// Collects validation errors. The billing-info validator runs unless the manual flag is
		/// set. With address validation on, an empty address box adds a delivery-address or
		/// primary-address required error depending on service type. The trimmed Address2 field is
		/// copied onto the primary address before the address validator runs.
		/// </summary>
		private List<ValidationResult> Validation()
		{
			var result = new List<ValidationResult>();

			if (!manualAdressValidation){
				var vr = _validator.Validate(Settings, model.BillingInfo, model.ServiceSelector.CleaningServiceType);
				result.AddRange(vr.Results);
			}

			if (!Settings.Views.General.DisableAddressValidation)
			{
				// Text that is only whitespace counts as empty.
				if (string.IsNullOrEmpty(_address.Text?.Trim()))
				{
					if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.Scheduled)
					{
						result.Add(new ValidationResult(Settings.Views.General.ValidationErrors.DeliveryAddressRequiredError));
					}
					else
					{
						result.Add(new ValidationResult(Settings.Views.General.ValidationErrors.PrimaryAddressRequiredError));
					}
				}

				if (model.BillingInfo.PrimaryAddress != null)
				{
					var vr = new AddressModelValidator().Validate(Settings, model.BillingInfo.PrimaryAddress);
					result.AddRange(vr.Results);
				}
			}

			if (model.BillingInfo.PrimaryAddress != null)
			{
				var address2 = _etAddress2.Text?.Trim();
				model.BillingInfo.PrimaryAddress.Address2 = address2;
			}

			if (model.BillingInfo.PrimaryAddress != null)
			{
				var vr = new AddressModelValidator().Validate(Settings, model.BillingInfo.PrimaryAddress);
				result.AddRange(vr.Results);
			}

			return result;
		}

		/// <summary>
		/// Opens the card-scanner activity, asking it to also capture the expiry, and waits for its
		/// result under the card-reader request code.
		/// </summary>
		private void IvCreditCardNumberOnClick(object sender, EventArgs eventArgs)
		{
			var intent = new Intent(Context, typeof(Card.IO.CardIOActivity));
			intent.PutExtra(Card.IO.CardIOActivity.ExtraRequireExpiry, true);
			intent.PutExtra(Card.IO.CardIOActivity.ExtraUseCardioLogo, true);
			StartActivityForResult(intent, _cardReaderRequestCode);
		}

		/// <summary>
		/// Card-scanner results fill the number, the expiry if valid, and the postal code if
		/// present. Example: month 3 is written as "03" followed by the last two digits of the
		/// year. Manual-address results complete _taskManualType with the entered model when the
		/// result is Ok, and with null otherwise.
		/// </summary>
		public override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
		{
			if (_cardReaderRequestCode.Equals(requestCode) && data != null)
			{
				var scanResult = data.GetParcelableExtra(Card.IO.CardIOActivity.ExtraScanResult).JavaCast<Card.IO.CreditCard>();
				_etCreditCardNumber.Text = scanResult.CardNumber;
				if (scanResult.IsExpiryValid)
				{
					// The scanned year and month are turned into the first day of that month only
					// to format it as MM/yy.
					var date = new DateTime((int)scanResult.ExpiryYear, scanResult.ExpiryMonth, 1);
					_etCreditCardExpiration.Text = date.ToString("MM/yy");
				}

				if (scanResult.PostalCode != null)
				{
					_etCreditCardBillingZip.Text = scanResult.PostalCode;
				}
			}
			else if (_manualAddressTypeRequestCode.Equals(requestCode))
			{
				if (resultCode == Result.Ok)
				{
					var result = AddressManuallyTypeDialog.GetAddressModel(data);
					_taskManualType.SetResult(result);
				}
				else
				{
					_taskManualType.SetResult(null);
				}
			}
		}

		public void OnConnected(Bundle connectionHint)
		{
		}

		public void OnConnectionSuspended(int cause)
		{
		}

		public void OnConnectionFailed(ConnectionResult result)
		{
		}

		/// <summary>
		/// Copies the raw address text and locker PIN into the sign-up attempt, so partial data is
		/// kept even when the address was never resolved.
		/// </summary>
		public override void SetPartialSignupData()
		{
			model.SignUpAttempt.PrimaryAddress = this._address.Text;
			model.SignUpAttempt.LockerPIN = this._etLockerPin.Text;
		}
	}
}
