/*
 * Shows and edits a customer profile: name, birthday, phones, primary address, credit cards,
 * preferences, locker details and the switch from counter to delivery service. OnCreate builds the
 * phone-type list and a placeholder model, OnCreateView binds, styles and wires the views, then
 * RestoreFromModel copies the model into the views and SetEditMode turns editing on or off.
 * OnActivityCreated loads the profile once and keeps a JSON snapshot of it; SetModel later copies
 * view text back into the model so IsDataChanged can compare it with that snapshot. Saving is
 * gated by three address-valid flags and ValidateAddress (geocoding, a pick among candidates, a
 * route lookup), then runs the phone check, card tokenizing, the profile save and an optional
 * delivery conversion. Child screens for addresses, cards, instructions and stores report back
 * through OnActivityResult, which tells them apart by request code.
 */
using System.Linq;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.Graphics;
using Android.OS;
using Android.Text;
using Android.Views;
using Android.Views.InputMethods;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Address;
using SPOT.Mobile.Client.Android.UI.CreditCard;
using SPOT.Mobile.Client.Android.UI.CreditCard.Adapter;
using SPOT.Mobile.Client.Android.UI.Dialogs;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Profile.Adapter;
using SPOT.Mobile.Client.Android.UI.Profile.Model;
using SPOT.Mobile.Client.Android.UI.Stores;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Validators;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.Clearent;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System.Collections.Generic;
using System.Text;
using System;
using Android.Support.V7.Widget;
using Object = Java.Lang.Object;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using PhoneType = SPOT.Mobile.Client.Android.UI.SignUp.Model.PhoneType;

namespace SPOT.Mobile.Client.Android.UI.Profile
{
    /// <summary>
    /// Keeps all of its state in the container model that the RestoreFragment base exposes as
    /// Model; RestoreFromModel (model to views) and SetModel (views to model) override base methods
    /// and are the only two places where data crosses between the two.
    /// </summary>
    public class ProfileFragment : RestoreFragment<ProfileContainerModel>
    {
        /// <summary>
        /// Request codes passed to StartActivityForResult; OnActivityResult compares the returned
        /// code with these to tell which child screen answered, so each value must differ from the
        /// others. Both credit-card codes open the same card screen, but a result under the
        /// delivery code also calls EnableDelivery again.
        /// </summary>
        private readonly int _creditCardRequestCode = 10001;
        private readonly int _instructionRequestCode = 10002;
        private readonly int _billingAddressRequestCode = 10003;
        private readonly int _deliveryAddressRequestCode = 10004;
        private readonly int _selectStoreRequestCode = 10006;
        private readonly int _deliveryAddressEnableRequestCode = 10007;
        private readonly int _creditCardForDeliveryRequestCode = 10008;

        /// <summary>
        /// Bundle keys under which OnSaveInstanceState writes _isEditMode and _isEnableDelivery and
        /// from which OnCreate reads them back after the fragment is recreated.
        /// </summary>
        private readonly string EditModeArgs = "EditModeArgs";
        private readonly string IsCounterArgs = "IsCounterArgs";

        private EditWithIcon _etFirstName;
        private EditWithIcon _etLastName;
        private TextViewBase _tvDate;
        private LinearLayout _llDate;
        /// <summary>
        /// The phone field also shows a dropdown of phone masks; its text holds the number for
        /// whichever phone type _sPhoneType currently shows, not for every phone in the model.
        /// </summary>
        private AutoCompleteWithIcon _etPhoneNumber;
        /// <summary>
        /// Formats the phone text as it changes. Its Mask is swapped whenever another phone type is
        /// shown, and its ForseMask holds a mask the user picked from the dropdown so that the
        /// autocomplete handler stops offering other masks.
        /// </summary>
        private PhoneEditMaskDelegate phoneMaskDelegate;
        /// <summary>
        /// The label text is also the key for the current phone type: several methods find the
        /// current type by matching this text against the Name of each entry in _phoneTypes.
        /// </summary>
        private TextView _sPhoneType;
        private EditWithIcon _etEmail;
        private EditWithIcon _etAddressLine1;
        private EditWithIcon _etAddressLine2;
        private EditWithIcon _etSuburb;
        private EditWithIcon _etCity;
        private EditWithIcon _etState;
        private EditWithIcon _etZipCode;
        private TextViewBase _tvRouteServiceType;
        private RelativeLayout _rlRouteService;
        private RecyclerView _rvCreditCards;
        private Button _btnSpecialInstructions;
        private Button _btnNotification;
        private Button _btnEditCreditCard;
        private Button _btnDeliveryEnable;
        
        private CustomerService _customerService;
        /// <summary>
        /// The order of this list is the order in which ShowNextPhoneType cycles through the phone
        /// types when the label is tapped.
        /// </summary>
        private List<PhoneType> _phoneTypes;

        /// <summary>
        /// True while the profile is editable; SetEditMode applies it to every input, and several
        /// click handlers branch on it between opening an editor screen and showing a read-only
        /// dialog.
        /// </summary>
        private bool _isEditMode;
        /// <summary>
        /// Recomputed by RestoreFromModel as true when settings allow switching from counter to
        /// route service and the profile has no route name. It controls the Enable Delivery button
        /// and the route-service row, and limits the instructions screen to cleaning instructions.
        /// </summary>
        private bool _isEnableDelivery;
        /// <summary>
        /// Set only by EnableDelivery after the user confirms. From then on the primary or delivery
        /// address is validated as a route address, the delivery-address button stays shown, and
        /// Save calls ConvertToDelivery once a route id is known.
        /// </summary>
        private bool _convertToDelivery;

        private LinearLayout _llAddressButtonContainer;
        private View _dividerAddress;
        private Button _btnBillingAddress;
        private Button _btnDeliveryAddress;
        private Button _btnValidateAddress;
        private View _dividerService;
        private TextWithIcon _serviceType;
        private EditWithIcon _servicePin;
        private TextView _tvCreditCardsTitle;
        private View _sCreditCards;

        private ListView _lvPreferences;

        private View _llCreditCardButtonContainer;

        private global::Android.Support.V7.Widget.SwitchCompat _sCreditCardNotification;
        private TextView _tvCreditCardNotification;

        /// <summary>
        /// Each flag is true when its address has been checked, or needs no check, since it last
        /// changed. Loading sets all three; SetModel, EnableDelivery and OnActivityResult clear
        /// them when an address changes; ValidateAddress sets them again. Save, exit and the
        /// validate button skip ValidateAddress only when all three are true and the delivery
        /// coordinates are nonzero.
        /// </summary>
        public bool _isPrimaryAddressValid;
        public bool _isDeliveryAddressValid;
        public bool _isBilingAddressValid;

        /// <summary>
        /// Toggled between OnDemand and FixedLocation by tapping the route-service row; Save casts
        /// it to short and sends it as both the delivery and the pickup type of the conversion.
        /// </summary>
        private SYTANOR.Mobile.Client.Core.Common.Enums.RouteServiceType SelectedRouteService = SYTANOR.Mobile.Client.Core.Common.Enums.RouteServiceType.OnDemand;
        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            // The customer service is used for loading, saving, checking the phone, converting to
            // delivery, resolving routes and reading settings.
            _customerService = FragmentWithContextProperty.VELRENIAApp.Services.Customer;
            // Captions come from settings, so the label text of each type can change per
            // configuration; lookups that match the label against Name depend on these five
            // captions being distinct.
            _phoneTypes = new List<PhoneType>()
            {
                new PhoneType(Core.Common.Enums.PhoneType.Mobile, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeMobileCaption),
                new PhoneType(Core.Common.Enums.PhoneType.Home, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeHomeCaption),
                new PhoneType(Core.Common.Enums.PhoneType.Business, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeBusinessCaption),
                new PhoneType(Core.Common.Enums.PhoneType.Principal, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypePrincipalCaption),
                new PhoneType(Core.Common.Enums.PhoneType.Other, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeOtherCaption)
            };
            // A recreated fragment gets back its edit mode and enable-delivery flag here;
            // RestoreFromModel later recomputes _isEnableDelivery from the model anyway.
            if (savedInstanceState != null)
            {
                _isEditMode = savedInstanceState.GetBoolean(EditModeArgs);
                _isEnableDelivery = savedInstanceState.GetBoolean(IsCounterArgs);
            }
            // The base may have restored Model already; if not, a placeholder with an empty
            // RouteInfo lets views and handlers read Model.Data before loading finishes. Its
            // IsLoadedData stays false, so OnActivityCreated goes on to load the profile.
            if (Model == null)
            {
                Model = new ProfileContainerModel
                {
                    Data = new SYTANOR.Mobile.Client.Core.UI.Profile.Models.ProfileModel
                           {
                               RouteInfo = new RouteInfoModel()
                           }
                };
            }
        }

        /// <summary>
        /// Runs after OnCreateView has returned, so _etPhoneNumber is already bound when Init is
        /// called on it.
        /// </summary>
        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);
            _etPhoneNumber.Init();
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            // Inflated without attaching to the container; the fragment machinery attaches the
            // returned view itself.
            View view = inflater.Inflate(Resource.Layout.fragment_profile, container, false);
            _etFirstName = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_firstname);
            _etFirstName.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.NameInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.FirstNameInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );

            _etLastName = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_lastname);
            _etLastName.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.NameInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.LastNameInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );

            _tvDate = view.FindViewById<TextViewBase>(Resource.Id.fragment_profile_textview_date);
            _tvDate.SetFrameworkLabelAttributes(
              "",
              FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
              FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _tvDate.SetHintTextColor(FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor.Color());
            _tvDate.Hint = FragmentWithContextProperty.Settings.Views.General.InputFields.BirthdayInputFieldHint;

            _llDate = view.FindViewById<LinearLayout>(Resource.Id.fragment_profile_linearlayout_date);
            // One setting hides both the birthday row and its divider, so the layout shows neither
            // or both.
            view.FindViewById(Resource.Id.fragment_profile_linearlayout_date).Visibility = FragmentWithContextProperty.Settings.Views.Profile.HideBirthdayField.Value
                ? ViewStates.Gone : ViewStates.Visible;
            view.FindViewById(Resource.Id.fragment_profile_linearlayout_date_divider).Visibility = FragmentWithContextProperty.Settings.Views.Profile.HideBirthdayField.Value
                ? ViewStates.Gone : ViewStates.Visible;

            _etPhoneNumber = view.FindViewById<AutoCompleteWithIcon>(Resource.Id.fragment_profile_edit_phonenumber);
            _etPhoneNumber.SetFrameworkAutoCompleteWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.PhoneInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PhoneInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );

            // The same mask array feeds the formatting delegate and every GetPreferredMasks call
            // below, so suggestions and formatting use one set of masks.
            string[] masks = FragmentWithContextProperty.Settings.System.Locality.PhoneMasks
                                                        .Items.Select(m => m.Mask.Value).ToArray();
            phoneMaskDelegate = new PhoneEditMaskDelegate(masks);

            _etPhoneNumber.EditText.TextChanged += phoneMaskDelegate.Delegate;
            // Subscribed after the mask delegate, so it runs after the text has been formatted.
            // Edits that replace as many characters as they remove (a one-for-one substitution)
            // skip the dropdown logic entirely.
            _etPhoneNumber.EditText.TextChanged += ((s, a) =>
            {
                if (a.AfterCount != a.BeforeCount)
                {
                    var preferredMasks = MaskHelper.GetPreferredMasks(a.Text.ToString(),
                                                                      masks);

                    // While the mask the user forced is still among the preferred masks for the
                    // current text, the dropdown is closed and the choice kept; once the text no
                    // longer fits it, the forced mask is dropped and the candidates are offered
                    // again.
                    if (!preferredMasks.Any(m => m == phoneMaskDelegate.ForseMask))
                    {
                        phoneMaskDelegate.ForseMask = null;
                        var autocomplete = preferredMasks.Select(m => new AutoCompleteItem { Text = m })
                                                         .ToList();
                        // With two or more candidate masks the dropdown lists them; with one or
                        // none it is closed, since there is nothing to choose between.
                        if (autocomplete.Count > 1)
                        {
                            _etPhoneNumber.ShowDropDown(autocomplete);
                        }
                        else
                        {
                            _etPhoneNumber.Dismiss();
                        }
                    }
                    else
                    {
                        _etPhoneNumber.Dismiss();
                    }
                }
            });

            // Picking a mask stores it on the phone entry of the type shown in the label, creating
            // that entry if the model has none yet, so the choice survives a switch to another
            // phone type and back.
            _etPhoneNumber.SelectItem += (item =>
            {
                PhoneType curPhoneTypeIndex = _phoneTypes.FirstOrDefault(r => r.Name == _sPhoneType.Text);
                PhoneModel phone = Model.Data.Phones.FirstOrDefault(p=>p.PhoneType == curPhoneTypeIndex.Key.ToString());
                if(phone == null)
                {
                    phone = new PhoneModel
                    {
                        PhoneType = curPhoneTypeIndex.Key.ToString()
                    };
                    Model.Data.Phones.Add(phone);
                }
            
                phone.PhoneMask = item.Text;
                phoneMaskDelegate.ForseMask = item.Text;
                phoneMaskDelegate.Mask = item.Text;

                // Assigning the text to itself (or an empty string if it is null) raises
                // TextChanged, so the delegate reformats the current number with the newly chosen
                // mask.
                _etPhoneNumber.EditText.Text = _etPhoneNumber.EditText.Text ?? "";
            });

            _sPhoneType = view.FindViewById<TextView>(Resource.Id.fragment_profile_textview_phone_type);
            _sPhoneType.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonSmallFontBold, FragmentWithContextProperty.Settings.Views.General.PrimaryColor);


            _etEmail = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_email);
            _etEmail.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.EmailInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.EmailInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );
            _etAddressLine1 = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_address_1);
            _etAddressLine1.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address1InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );
            // Every primary-address field passes its new text and the model's stored value to
            // ChechCanChangeAddress, which can reject the edit when the address is locked by open
            // route orders.
            _etAddressLine1.EditText.TextChanged += (sender, args) =>
            {
                ChechCanChangeAddress((EditText)sender, args.Text.ToString(), Model.Data.PrimaryAddress.Address1);
            };
            _etAddressLine2 = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_address_2);
            _etAddressLine2.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.Address2InputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );
            _etAddressLine2.EditText.TextChanged += (sender, args) =>
            {
                ChechCanChangeAddress((EditText)sender, args.Text.ToString(), Model.Data.PrimaryAddress.Address2);
            };
            _etCity = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_city);
            // In the NZ locality the hints are swapped: _etCity shows the state/province hint and,
            // below, _etState and _etSuburb show the city hint. Outside the USA, _etCity is
            // written to the model's State and _etSuburb to its City (see SetModel).
            if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value == "NZ")
            {
                _etCity.SetFrameworkEditWithIconAttributes(
                   FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                   FragmentWithContextProperty.Settings.Views.General.InputFields.StateProvinceInputFieldHint,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
               );
            }
            else
            {
                _etCity.SetFrameworkEditWithIconAttributes(
                   FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                   FragmentWithContextProperty.Settings.Views.General.InputFields.CityInputFieldHint,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
               );
            }
            _etCity.EditText.TextChanged += (sender, args) =>
            {
                // Outside the USA this field holds the model's State rather than City, so the
                // stored value it is compared with follows that mapping.
                ChechCanChangeAddress((EditText)sender, args.Text.ToString(),
                    FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value != "USA" ? Model.Data.PrimaryAddress.State : Model.Data.PrimaryAddress.City);
            };
            _etState = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_state);
            if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value == "NZ")
            {
                _etState.SetFrameworkEditWithIconAttributes(
                   FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                   FragmentWithContextProperty.Settings.Views.General.InputFields.CityInputFieldHint,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
               );
            }
            else
            {
                _etState.SetFrameworkEditWithIconAttributes(
                   FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                   FragmentWithContextProperty.Settings.Views.General.InputFields.StateProvinceInputFieldHint,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                   FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
               );
            }
            _etState.EditText.TextChanged += (sender, args) =>
            {
                ChechCanChangeAddress((EditText)sender, args.Text.ToString(), Model.Data.PrimaryAddress.State);
            };
            _etSuburb = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_suburb);
            // Outside the USA the state field and its divider are hidden and the suburb field is
            // used; inside the USA the suburb field is hidden and never gets a change handler.
            if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value != "USA")
            {
                _etState.Visibility = ViewStates.Gone;
                view.FindViewById<View>(Resource.Id.sign_up_divider3).Visibility = ViewStates.Gone;
                if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value == "NZ")
                {
                    _etSuburb.SetFrameworkEditWithIconAttributes(
                        FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                        FragmentWithContextProperty.Settings.Views.General.InputFields.CityInputFieldHint,
                        FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                        FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                        FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
                    );
                }
                else
                {
                    _etSuburb.SetFrameworkEditWithIconAttributes(
                        FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                        FragmentWithContextProperty.Settings.Views.General.InputFields.StateProvinceInputFieldHint,
                        FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                        FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                        FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
                    );
                }
                _etSuburb.EditText.TextChanged += (sender, args) =>
                {
                    ChechCanChangeAddress((EditText)sender, args.Text.ToString(), Model.Data.PrimaryAddress.City);
                };
            }
            else
            {
                _etSuburb.Visibility = ViewStates.Gone;
            }
            _etZipCode = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_zipcode);
            _etZipCode.SetFrameworkEditWithIconAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.AddressInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PostalCodeInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );
            // The zip field gets a numeric keyboard only when every configured postal mask is
            // all-numeric; a single mask with letters switches it to a text keyboard.
            _etZipCode.EditText.InputType =
                MaskHelper.IsAllNumericMasks(
                    FragmentWithContextProperty.Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value)
                        .ToArray())
                    ? global::Android.Text.InputTypes.ClassNumber
                    : global::Android.Text.InputTypes.ClassText;
            // Outside the UK locality the postcode is reformatted as typed by an EditMaskDelegate
            // built from the postal masks; in the UK the text is left as typed.
            if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort != "UK")
            {
                _etZipCode.EditText.TextChanged += new EditMaskDelegate(FragmentWithContextProperty.Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value).ToArray(), EditMaskDelegate.EditMaskType.PostCode).Delegate;
            }
            _etZipCode.EditText.TextChanged += (sender, args) =>
            {
                ChechCanChangeAddress((EditText)sender, args.Text.ToString(), Model.Data.PrimaryAddress.Zip);
            };
            _tvCreditCardsTitle = view.FindViewById<TextView>(Resource.Id.fragment_profile_textview_credit_cards_Title);
            _tvCreditCardsTitle.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.Profile.CreditCardsTitle.Value,
                FragmentWithContextProperty.Settings.Views.General.ViewSubtitleFont,
                FragmentWithContextProperty.Settings.Views.General.PrimaryColor
            );
            _rvCreditCards = view.FindViewById<RecyclerView>(Resource.Id.fragment_profile_listview_credit_cards);
            _sCreditCards = view.FindViewById(Resource.Id.SeparatorCreditCard);

            var routeServiceIconImageView = view.FindViewById<ImageView>(Resource.Id.fragment_profile_route_type_icon);
            routeServiceIconImageView.SetFrameworkImage(FragmentWithContextProperty.Settings.Views.General.InputFields.RouteServiceIcon);
            
            var routeServiceHintTextView = view.FindViewById<TextViewBase>(Resource.Id.fragment_profile_textview_route_type_hint);
            routeServiceHintTextView.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.RouteServiceHint.Value,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor);

            _tvRouteServiceType = view.FindViewById<TextViewBase>(Resource.Id.fragment_profile_textview_route_type);
            _tvRouteServiceType.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.Signup.RouteServiceOnDemandText.Value,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonSmallFontBold, FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            _rlRouteService = view.FindViewById<RelativeLayout>(Resource.Id.fragment_profile_relativelayout_route_type);
            // Each tap flips between the two route-service values and refreshes the label; the
            // call after the handler shows the initial OnDemand text.
            _rlRouteService.Click += (sender, args) =>
            {
                SelectedRouteService = SelectedRouteService == SYTANOR.Mobile.Client.Core.Common.Enums.RouteServiceType.OnDemand
                    ? SYTANOR.Mobile.Client.Core.Common.Enums.RouteServiceType.FixedLocation
                    : SYTANOR.Mobile.Client.Core.Common.Enums.RouteServiceType.OnDemand;
                UpdateRouteServiceField();
            };
            UpdateRouteServiceField();

            _btnSpecialInstructions = view.FindViewById<Button>(Resource.Id.fragment_profile_button_instruction);
            _btnSpecialInstructions.SetFrameworkButtonAttributes(
              FragmentWithContextProperty.Settings.Views.Profile.SpecialInstructionsButtonCaption,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor
            );

            _btnNotification = view.FindViewById<Button>(Resource.Id.fragment_profile_button_notification);
            _btnNotification.SetFrameworkButtonAttributes(
              FragmentWithContextProperty.Settings.Views.Profile.NotificationsButtonCaption,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor
            );

            _btnEditCreditCard = view.FindViewById<Button>(Resource.Id.fragment_profile_button_edit_credit_card);
            _btnEditCreditCard.SetFrameworkButtonAttributes(
              FragmentWithContextProperty.Settings.Views.Profile.AddOrRemoveCreditCardButtonCaption,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor
            );



            _btnDeliveryEnable = view.FindViewById<Button>(Resource.Id.fragment_profile_button_delivery_enable);
            _btnDeliveryEnable.SetFrameworkButtonAttributes(
              FragmentWithContextProperty.Settings.Views.Profile.EnableDeliveryButtonCaption,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor


            );
            _llAddressButtonContainer = view.FindViewById<LinearLayout>(Resource.Id.fragment_profile_linearlayout_address_button_container);
            _dividerAddress = view.FindViewById(Resource.Id.SeparatorAddress);
            _btnBillingAddress = view.FindViewById<Button>(Resource.Id.fragment_profile_button_billing_address);
            _btnBillingAddress.SetFrameworkButtonAttributes(
              FragmentWithContextProperty.Settings.Views.Profile.BillingAddressButtonCaption,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor
            );
            _btnDeliveryAddress = view.FindViewById<Button>(Resource.Id.fragment_profile_button_route_address);
            _btnDeliveryAddress.SetFrameworkButtonAttributes(
              FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressButtonCaption,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor
            );
            _btnValidateAddress = view.FindViewById<Button>(Resource.Id.fragment_profile_button_validate_address);
            _btnValidateAddress.SetFrameworkButtonAttributes(
              FragmentWithContextProperty.Settings.Views.Profile.ValidateRouteAddressButtonCaption,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
              FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor
            );
            // The validate button is hidden when address validation is disabled by settings;
            // SetEditMode applies the same rule together with edit mode.
            _btnValidateAddress.Visibility = FragmentWithContextProperty.Settings.Views.General.DisableAddressValidation.Value ? ViewStates.Gone : ViewStates.Visible;

            _dividerService = view.FindViewById(Resource.Id.fragment_profile_linearlayout_service_type_divider);
            _serviceType = view.FindViewById<TextWithIcon>(Resource.Id.fragment_profile_edit_service_type);
            _serviceType.TextView.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.General.EmptyString,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _serviceType.TextView.Hint = FragmentWithContextProperty.Settings.Views.General.InputFields.ServiceTypeHint.Value;
            _serviceType.ImageView.SetImageBitmap(FragmentWithContextProperty.Settings.Views.General.InputFields.LockerPINIcon.Bitmap());

            _servicePin = view.FindViewById<EditWithIcon>(Resource.Id.fragment_profile_edit_locker_pin);
            _servicePin.SetFrameworkEditWithIconAttributes(
              FragmentWithContextProperty.Settings.Views.General.InputFields.LockerPINIcon,
              FragmentWithContextProperty.Settings.Views.General.InputFields.LockerPINHint,
              FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
              FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
              FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor
            );
            // Caps the width of the PIN field at four ems; this sets the view width and does not
            // limit how many characters can be typed.
            _servicePin.EditText.SetMaxEms(4);

            _lvPreferences = view.FindViewById<ListView>(Resource.Id.fragment_profile_listview_preferences);
            _llCreditCardButtonContainer = view.FindViewById(Resource.Id.fragment_profile_linearlayout_credit_card_containter);

            _sCreditCardNotification = view.FindViewById<global::Android.Support.V7.Widget.SwitchCompat>(Resource.Id.fragment_profile_switch_CreditCardNotification);
            _sCreditCardNotification.SetFrameworkSelectedColor(FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            _tvCreditCardNotification = view.FindViewById<TextView>(Resource.Id.fragment_profile_textview_CreditCardNotification);
            _tvCreditCardNotification.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.General.InputFields.TextNotificationSwitchCaption,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor
            );

            var creditCardsIconImageView = view.FindViewById<ImageView>(Resource.Id.fragment_profile_credit_card_icon);
            creditCardsIconImageView.SetFrameworkImage(FragmentWithContextProperty.Settings.Views.General.InputFields.TextNotificationSwitchIcon);

            // Order matters: handlers must be attached before RestoreFromModel fills the fields,
            // and SetEditMode comes last because it reads the preference adapter that
            // RestoreFromModel installs.
            SubscribeToEvents();

            RestoreFromModel();
            SetEditMode(_isEditMode);
            return view;
        }


        /// <summary>
        /// Shows the caption that matches SelectedRouteService; FixedLocation uses the
        /// scheduled-service text.
        /// </summary>
        private void UpdateRouteServiceField()
        {
            if (SelectedRouteService == SYTANOR.Mobile.Client.Core.Common.Enums.RouteServiceType.OnDemand)
            {
                _tvRouteServiceType.Text = FragmentWithContextProperty.Settings.Views.Signup.RouteServiceOnDemandText;
            }
            else
            {
                _tvRouteServiceType.Text = FragmentWithContextProperty.Settings.Views.Signup.RouteServiceScheduledText;
            }
        }

        /// <summary>
        /// Callers pass the new field text as the second argument and the model's stored value as
        /// the third. The edit is refused only when the customer has a route name, no separate
        /// delivery address, and in-process or ready orders. For example, with stored "Main St" and
        /// typed "Main Stx", the dialog appears and the field goes back to "Main St".
        /// </summary>
        private void ChechCanChangeAddress(EditText ediText, string before, string after)
        {
            // An empty or missing delivery address means the primary address serves as the route
            // address, so that is the only case in which primary fields are locked.
            if(String.IsNullOrEmpty(Model.Data.DeliveryAddress?.ToString()) && !String.IsNullOrEmpty(Model.Data.RouteName))
            {
                if(Model.Data.InProcessOrderCount > 0 || Model.Data.ReadyOrderCount > 0)
                {
                    if(!before.Equals(after))
                    {
                        ShowCantEditMessage();
                        // Writing the stored value back raises TextChanged again, but both strings
                        // are then equal, so the handler does nothing on that second pass.
                        ediText.Text = after;
                        ediText.ClearFocus();
                    }
                }
            }
        }

        /// <summary>
        /// Persists the two flags that are not part of Model; the base is assumed to handle the
        /// model itself.
        /// </summary>
        public override void OnSaveInstanceState(Bundle outState)
        {
            base.OnSaveInstanceState(outState);
            outState.PutBoolean(EditModeArgs, _isEditMode);
            outState.PutBoolean(IsCounterArgs, _isEnableDelivery);
        }

        /// <summary>
        /// Applies edit mode to every input, the edit-only buttons, the preference list and the
        /// card list. It returns early when the base reports the fragment is not ready, and in that
        /// case _isEditMode is not updated either.
        /// </summary>
        public void SetEditMode(bool isEditMode)
        {
            if (IsNotReadyWork)
            {
                return;
            }

            if (!isEditMode)
            {
                // The keyboard is hidden only when leaving edit mode, so an open keyboard does not
                // stay over read-only fields.
                HideSoftKeyboard(Activity);
            }

            _isEditMode = isEditMode;

            _etFirstName.ControlEnabled = isEditMode;
            _etLastName.ControlEnabled = isEditMode;
            _llDate.Enabled = isEditMode;
            _etPhoneNumber.ControlEnabled = isEditMode;
            _etEmail.ControlEnabled = isEditMode;
            _etAddressLine1.ControlEnabled = isEditMode;
            _etAddressLine2.ControlEnabled = isEditMode;
            _etSuburb.ControlEnabled = isEditMode;
            _etCity.ControlEnabled = isEditMode;
            _etState.ControlEnabled = isEditMode;
            _etZipCode.ControlEnabled = isEditMode;
            _servicePin.ControlEnabled = isEditMode;
            // The Enable Delivery button appears only for a counter customer allowed to switch,
            // who is not already converting, and only while editing.
            _btnDeliveryEnable.Visibility = _isEnableDelivery && !_convertToDelivery && _isEditMode ? ViewStates.Visible : ViewStates.Gone;
            _btnValidateAddress.Visibility = !FragmentWithContextProperty.Settings.Views.General.DisableAddressValidation.Value && isEditMode ? ViewStates.Visible : ViewStates.Gone;
            _llCreditCardButtonContainer.Visibility = isEditMode ? ViewStates.Visible : ViewStates.Gone;

            _sCreditCardNotification.Enabled = isEditMode;

            ((PreferenceAdapter)_lvPreferences?.Adapter)?.SetEditMode(isEditMode);
            // The card adapter takes edit mode in its constructor, so it is rebuilt rather than
            // updated when the mode changes.
            SetCreditCardAdapter();

            if (isEditMode)
            {
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "SAVE"), new Tuple<string, string>("value", "PROFILE"));
            }
            else
            {
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "PROFILE"));
            }
        }

        /// <summary>
        /// Attaches the click and editor handlers; it runs once per OnCreateView, on freshly
        /// inflated views, so handlers are not attached twice to the same view.
        /// </summary>
        private void SubscribeToEvents()
        {
            _btnSpecialInstructions.Click += (sender, args) =>
            {
                ShowSpecialDialog();
            };

            _btnNotification.Click += ((sender, args) =>
            {
                // The notification screen receives the current edit mode; only opening it in
                // read-only mode is logged as a view.
                var intent = new Intent(Activity, typeof(ProfileNotificationGroupActivity));

                if (!_isEditMode)
                {
                    FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "VIEW"), new Tuple<string, string>("value", "NOTIFICATIONS"));
                }

                ProfileNotificationGroupActivity.SetEditModeToIntent(intent, _isEditMode);

                StartActivity(intent);
            });

            _sPhoneType.Click += OnSPhoneTypeOnClick;

            _btnEditCreditCard.Click += BtnEditCreditCardOnClick;
            _btnBillingAddress.Click += BtnBillingAddressOnClick;
            _btnDeliveryAddress.Click += BtnDeliveryAddressOnClick;
            _btnDeliveryEnable.Click += OnEnableDeliveryButtonClicked;
            _btnValidateAddress.Click += BtnValidateAddressOnClick;

            _etPhoneNumber.EditText.EditorAction += OnPhoneNumberOnEditorAction;

            // The picker starts from the stored birthdate, or default(DateTime) when there is
            // none. The chosen date goes straight into the model, not through SetModel, and the
            // label is refreshed.
            _llDate.Click += (sender, args) =>
            {
                DatepickerDialog.ShowDatePicker(Activity,
                    Model.Data.Birthdate ?? default(DateTime), time =>
                {
                    Model.Data.Birthdate = time;
                    UpdateDateField();
                });
            };
        }

        /// <summary>
        /// On Enter, Done or Next, a non-blank number that matches none of the available masks
        /// marks the action handled, which keeps focus on the field, and shows the phone error.
        /// Every other case sets Handled to false so the default editor action goes ahead.
        /// </summary>
        private void OnPhoneNumberOnEditorAction(object sender, TextView.EditorActionEventArgs args)
        {
            if (args.Event != null && args.Event.KeyCode == Keycode.Enter ||
                      args.ActionId == global::Android.Views.InputMethods.ImeAction.Done ||
                      args.ActionId == global::Android.Views.InputMethods.ImeAction.Next)
            {
                // Only the number is filled in, so the mask check runs against the raw field text
                // and does not depend on the phone type.
                PhoneModel tmpPhoneModel = new PhoneModel{Number = _etPhoneNumber.Text};

                if (!string.IsNullOrEmpty(tmpPhoneModel.Number) && !string.IsNullOrWhiteSpace(tmpPhoneModel.Number) &&
                    !PhoneValidation.DoesPhoneMatchAvailableMask(AndroidApp.Settings, tmpPhoneModel))
                {
                    args.Handled = true;
                    ShowValidateError(FragmentWithContextProperty.Settings.Views.General.ValidationErrors.PhoneInvalidError.Value);
                    return;
                }
            }
            args.Handled = false;
        }


        /// <summary>
        /// Asks for confirmation first; only Yes calls EnableDelivery, and the No button has no
        /// handler beyond closing the dialog.
        /// </summary>
        private void OnEnableDeliveryButtonClicked(object sender, EventArgs e)
        {
            DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                                      {
                                          Title = FragmentWithContextProperty.Settings.Views.Profile.EnableDeliveryConfirmTitle,
                                          Text = FragmentWithContextProperty.Settings.Views.Profile.EnableDeliveryConfirmMessage,
                                          ActiveButton = new DialogHelper.DialogHelperButtonArgs
                                                            {
                                                                Text = FragmentWithContextProperty.Settings.Views.General.Buttons.YesButtonCaption,
                                                                OnClick = (s, a) =>
                                                                              {
                                                                                  a.Dismiss();
                                                                                  EnableDelivery();
                                                                              }
                                                            },
                                          NegativeButton = new DialogHelper.DialogHelperButtonArgs
                                                            {
                                                                Text = FragmentWithContextProperty.Settings.Views.General.Buttons.NoButtonCaption
                                                            }
                                      }, Context).Show();

        }

        /// <summary>
        /// When settings require a card, delivery needs a primary card among cards that are not
        /// disabled and not expired; otherwise the user is offered the card screen under the
        /// delivery request code, and that result calls this method again. Once the check passes,
        /// the delivery controls are shown, addresses are marked for revalidation, edit mode starts
        /// and the delivery address editor opens.
        /// </summary>
        private void EnableDelivery()
        {
            if (FragmentWithContextProperty.Settings.Views.Signup.RouteServiceRequireCreditCard.Value)
            {
                // For example, two cards where the primary one is expired: the filter drops the
                // primary card, no remaining card has SetPrimary set, and the add-card dialog is
                // shown.
                if (!Model.Data.CreditCards.Where(c => !c.CardDisabled && ValidateHelper.CCExpiration(c.CardExpiration)).ToArray().Any(c => c.SetPrimary == true))
                {
                    DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                    {
                        Title = FragmentWithContextProperty.Settings.Views.RoutePickup.EnableDeliveryTitle,
                        Text = FragmentWithContextProperty.Settings.Views.RoutePickup.CCOFIsRequiredToDeliveryServiceText,
                        ActiveButton = new DialogHelper.DialogHelperButtonArgs
                        {
                            Text = FragmentWithContextProperty.Settings.Views.Profile.AddCreditCardButtonCaption,
                            OnClick = (s, a) =>
                            {
                                a.Dismiss();
                                OpenCreditCardPage(_creditCardForDeliveryRequestCode);
                            }
                        },
                        NegativeButton = new DialogHelper.DialogHelperButtonArgs
                        {
                            Text = FragmentWithContextProperty.Settings.Views.General.Buttons.CloseButtonCaption,
                            OnClick = (s, a) =>
                            {
                                a.Dismiss();
                            }
                        }
                    }, Context).Show();
                    return;
                }
            }

            _btnDeliveryAddress.Visibility = ViewStates.Visible;
            _llAddressButtonContainer.Visibility = ViewStates.Visible;
            _rlRouteService.Visibility = ViewStates.Visible;

            // Billing counts as valid only when there is no billing address to check. Primary and
            // delivery are cleared so the next save or validate runs ValidateAddress against the
            // route.
            _isBilingAddressValid = string.IsNullOrEmpty(Model.Data.BillingAddress?.ToString());
            _isPrimaryAddressValid = false;
            _isDeliveryAddressValid = false;
            // Set before SetEditMode so that SetEditMode hides the Enable Delivery button and
            // RestoreFromModel keeps the delivery-address button visible.
            _convertToDelivery = true;
            SetEditMode(true);

            var intent = new Intent(Activity, typeof(AddressActivity));
            var address = Model.Data.DeliveryAddress;
            AddressActivity.SetAddressToIntent(intent, FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressCaption, address, Model.Data.PrimaryAddress);
            // The result arrives in OnActivityResult under the enable-delivery code, which stores
            // the address and runs the validate-button handler.
            StartActivityForResult(intent, _deliveryAddressEnableRequestCode);
        }

        private void OnSPhoneTypeOnClick(object sender, EventArgs args)
        {
            ShowNextPhoneType();
        }

        /// <summary>
        /// Async void so it can serve as a click handler; OnActivityResult also calls it directly
        /// with null arguments. SetModel runs first so field edits reach the model and clear the
        /// primary flag when the address text changed.
        /// </summary>
        private async void BtnValidateAddressOnClick(object sender, EventArgs eventArgs)
        {
            SetModel();
            // If the delivery address is null, each lifted comparison null != 0 is true, so a
            // profile without a delivery address passes the coordinate test and depends only on
            // the three flags.
            if (_isBilingAddressValid && _isPrimaryAddressValid && _isDeliveryAddressValid &&
                Model.Data.DeliveryAddress?.Latitude != 0 &&
                Model.Data.DeliveryAddress?.Longitude != 0)
            {
                // Route customers and counter customers allowed to switch get the unable-to-assign
                // message when no route id is known; everyone else gets the valid message.
                if (!string.IsNullOrEmpty(Model.Data.RouteName) || _isEnableDelivery)
                {
                    if (Model.Data.RouteID != Guid.Empty)
                    {
                        ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageTitle.Value,
                            FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageBody.Value);
                    }
                    else
                    {
                        ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressUnableAssignDeliveryAreaTitle.Value,
                            FragmentWithContextProperty.Settings.Views.Profile.RouteAddressUnableAssignDeliveryAreaBody.Value);
                    }
                } else
                {
                    ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageTitle.Value,
                            FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageBody.Value);
                }
            }
            else if (await ValidateAddress())
            {
                // After validation, conversion in progress (rather than mere eligibility) decides
                // whether the route id matters to the message.
                if (!string.IsNullOrEmpty(Model.Data.RouteName) || _convertToDelivery)
                {
                    if (Model.Data.RouteID != Guid.Empty)
                    {
                        ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageTitle.Value,
                            FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageBody.Value);
                    }
                    else
                    {
                        ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressUnableAssignDeliveryAreaTitle.Value,
                            FragmentWithContextProperty.Settings.Views.Profile.RouteAddressUnableAssignDeliveryAreaBody.Value);
                    }
                } else
                {
                    ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageTitle.Value,
                            FragmentWithContextProperty.Settings.Views.Profile.RouteAddressValidMessageBody.Value);
                }
            }
        }
        /// <summary>
        /// In edit mode this opens the address editor with the billing address and the primary
        /// address; the result returns under the billing request code. In read-only mode it shows
        /// the formatted billing address, or the undefined-address text when it is blank.
        /// </summary>
        private void BtnBillingAddressOnClick(object sender, EventArgs eventArgs)
        {
            if (_isEditMode)
            {
                var intent = new Intent(Activity, typeof(AddressActivity));
                AddressActivity.SetAddressToIntent(intent, FragmentWithContextProperty.Settings.Views.Profile.BillingAddressCaption, Model.Data.BillingAddress, Model.Data.PrimaryAddress);
                StartActivityForResult(intent, _billingAddressRequestCode);
            }
            else
            {
                string addressInfo = Model.Data.BillingAddress?.ToString(true);
                if (string.IsNullOrWhiteSpace(addressInfo))
                {
                    addressInfo = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.AddressUndefinedError.Value;
                }

                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "VIEW"), new Tuple<string, string>("value", "BILLING_ADRESS"));
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.BillingAddressCaption,
                    Text = addressInfo,
                    ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption)
                }, Activity);
            }
        }

        private void BtnEditCreditCardOnClick(object sender, EventArgs eventArgs)
        {
            OpenCreditCardPage(_creditCardRequestCode);
        }

        /// <summary>
        /// Hands the current card list to the card screen. The request code decides whether
        /// OnActivityResult also retries EnableDelivery when the list comes back.
        /// </summary>
        private void OpenCreditCardPage(int requestCode)
        {
            var intent = new Intent(Activity, typeof(CreditCardActivity));
            CreditCardActivity.SetCreditCardToIntent(intent, Model.Data.CreditCards.ToJavaList());
            StartActivityForResult(intent, requestCode);
        }

        /// <summary>
        /// Same split as the billing button, with one extra rule: a route customer with in-process
        /// or ready orders cannot open the delivery editor and gets the can't-edit dialog instead.
        /// </summary>
        private void BtnDeliveryAddressOnClick(object sender, EventArgs eventArgs)
        {
            if (_isEditMode)
            {
                if (!string.IsNullOrEmpty(Model.Data.RouteName))
                {
                    if (Model.Data.InProcessOrderCount > 0 || Model.Data.ReadyOrderCount > 0)
                    {
                        ShowCantEditMessage();
                        return;
                    }
                }
                var intent = new Intent(Activity, typeof(AddressActivity));
                var address = Model.Data.DeliveryAddress;
                AddressActivity.SetAddressToIntent(intent, FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressCaption, address, Model.Data.PrimaryAddress);
                StartActivityForResult(intent, _deliveryAddressRequestCode);
            }
            else
            {
                string addressInfo = Model.Data.DeliveryAddress?.ToString(true);
                if (string.IsNullOrWhiteSpace(addressInfo))
                {
                    addressInfo = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.AddressUndefinedError.Value;
                }

                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "VIEW"), new Tuple<string, string>("value", "DELIVERY_ADRESS"));
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressCaption,
                    Text = addressInfo,
                    ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption)
                }, Activity);
            }
        }

        /// <summary>
        /// Async void lifecycle override. The profile is fetched only when the model is not marked
        /// loaded, so a model restored by the base after recreation is not requested again.
        /// OnOffline handles connectivity failures.
        /// </summary>
        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);
            if (!Model.IsLoadedData)
            {
                await RequestWrapper.ExecuteRequest(Activity, LoadProfile, new RequestWrapper.ExceptionHandler(OnOffline));
            }
        }

        /// <summary>
        /// Requests the profile with a callback, under the OnlyRefreshOnOnline cache policy. A
        /// login exception thrown while starting the request logs the user out.
        /// </summary>
        private Task LoadProfile(ProgressHolderHelper progressHolder)
        {
            try
            {
                return _customerService.GetProfile((model, preferences) =>
                                                                        {
                                                                            // The callback can arrive after the fragment has
                                                                            // lost its views, so it stops before touching any
                                                                            // view or the model.
                                                                            if (IsNotReadyWork)
                                                                            {
                                                                                return;
                                                                            }

                                                                            // Numbers are stripped to digits before the snapshot
                                                                            // is taken; IsDataChanged strips them the same way,
                                                                            // so formatting alone never counts as a change.
                                                                            LesstInPhoneOnlyNumber(model);

                                                                            // Two passes: first collect each notification type
                                                                            // that has a Disabled entry, then remove every other
                                                                            // entry of those types. For example, a type with
                                                                            // Email and Disabled entries keeps only Disabled.
                                                                            var notificationRemove = new List<string>();
                                                                            for (int i = 0; i < model.Notifications.Count; i++)
                                                                            {
                                                                                NotificationModel notification = model.Notifications[i];
                                                                                if (notification.MethodName.Equals("Disabled"))
                                                                                {
                                                                                    notificationRemove.Add(notification.TypeName);
                                                                                }
                                                                            }

                                                                            foreach (var typeName in notificationRemove)
                                                                            {
                                                                                for (int i = 0; i < model.Notifications.Count; i++)
                                                                                {
                                                                                    NotificationModel notification = model.Notifications[i];

                                                                                    if (notification.TypeName.Equals(typeName) && !notification.MethodName.Equals("Disabled"))
                                                                                    {
                                                                                        model.Notifications.RemoveAt(i);
                                                                                        // RemoveAt shifts later items down one place, so the
                                                                                        // index steps back to visit the item that moved into
                                                                                        // slot i.
                                                                                        i--;
                                                                                    }
                                                                                }
                                                                            }

                                                                            // The whole container is replaced; DataJson is the
                                                                            // cleaned model serialized at this moment, which
                                                                            // later change checks compare against.
                                                                            Model = new ProfileContainerModel
                                                                                    {
                                                                                        IsLoadedData = true,
                                                                                        Data = model,
                                                                                        DataJson = JsonConvert.SerializeObject(model),
                                                                                        PreferenceModels = preferences
                                                                                    };

                                                                            // Addresses as loaded from the server count as
                                                                            // validated until the user changes them.
                                                                            _isBilingAddressValid = true;
                                                                            _isPrimaryAddressValid = true;
                                                                            _isDeliveryAddressValid = true;
                                                                            RestoreFromModel();
                                                                        }, CachePolicy.OnlyRefreshOnOnline);
            }
            catch (SPOTAPILoginException ex)
            {
                LogoutHandler.PerformLogout(Activity, ex);
            }

            return null;
        }

        /// <summary>
        /// Rewrites every phone number in place to its numeric characters only, so it changes the
        /// model it is given.
        /// </summary>
        private void LesstInPhoneOnlyNumber(ProfileModel model)
        {
            foreach (PhoneModel number in model.Phones)
            {
                number.Number = GetOnlyNumber(number.Number);
            }
        }
        /// <summary>
        /// Keeps characters for which char.IsNumber is true; that covers 0-9 and other Unicode
        /// numeric characters too. For example "(12) 345-678" becomes "12345678".
        /// </summary>
        private string GetOnlyNumber(string number)
        {
            var result = new StringBuilder();
            foreach (var c in number)
            {
                if (char.IsNumber(c))
                {
                    result.Append(c);
                }
            }

            return result.ToString();
        }
        /// <summary>
        ///     Save data to server and handle result
        /// </summary>
        /// <returns>True if data saved succefully and False otherwise</returns>
        public async Task<bool> OnSaveClick()
        {
            // Pulls field text into the model so the flags reflect the latest edits before they
            // are tested.
            SetModel();
            // Same gate as the validate button: with every flag set and nonzero delivery
            // coordinates the address round trip is skipped and the save goes ahead directly.
            if (_isBilingAddressValid && _isPrimaryAddressValid && _isDeliveryAddressValid &&
                Model.Data.DeliveryAddress?.Latitude != 0 &&
                Model.Data.DeliveryAddress?.Longitude != 0)
            {
                if (await Save())
                {
                    ((ProfileActivity)Activity).SetRightButtonBackground(FragmentWithContextProperty.Settings.Views.Profile.ProfileEditCaption.Value);

                    // Flipping the flag ends editing when this is called from edit mode; the
                    // activity's right button changes back to the edit caption.
                    _isEditMode = !_isEditMode;
                    SetEditMode(_isEditMode);
                    return true;
                }
            }
            else
            {
                // The flags are tested again after validation because ValidateAddress changes them
                // while it runs.
                bool isValidAddress = await ValidateAddress();
                if (isValidAddress && _isBilingAddressValid && _isPrimaryAddressValid && _isDeliveryAddressValid)
                {
                    if (await Save())
                    {
                        ((ProfileActivity)Activity).SetRightButtonBackground(FragmentWithContextProperty.Settings.Views.Profile.ProfileEditCaption.Value);

                        _isEditMode = !_isEditMode;
                        SetEditMode(_isEditMode);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Runs the save inside RequestWrapper and returns true when the save succeeded or nothing
        /// had changed. The phone dropdown is closed first so it does not stay over the progress
        /// display.
        /// </summary>
        public async Task<bool> Save()
        {
            _etPhoneNumber?.Dismiss();

            var result = false;
            // Notifications are read here as well as inside the lambda, so the restore after the
            // request still has the original list when the lambda returns before setting them
            // aside.
            var notifications = Model.Data.Notifications;
            await RequestWrapper.ExecuteRequest(Activity, async helper =>
                                                                  {
                                                                      // SetModel runs again inside the request so the
                                                                      // change test and the validator see the current
                                                                      // field text.
                                                                      SetModel();

                                                                      // An unchanged model counts as saved without any
                                                                      // network call.
                                                                      if (!IsDataChanged())
                                                                      {
                                                                          result = true;
                                                                          return;
                                                                      }

                                                                      ModelValidationResult validationResult = new ProfileModelValidator().Validate(FragmentWithContextProperty.Settings, Model.Data);
                                                                      if (!validationResult.IsValid)
                                                                      {
                                                                          ShowValidateError(validationResult);
                                                                          result = false;
                                                                          return;
                                                                      }

                                                                      // Unless disabled by settings, a non-blank Mobile
                                                                      // number is checked by the customer service; any
                                                                      // exception from that check stops the save.
                                                                      if (!FragmentWithContextProperty.Settings.Views.General.DisableMobilePhoneNumberValidation.Value)
                                                                      {
                                                                          try
                                                                          {
                                                                            var mobilephone = Model.Data.Phones.FirstOrDefault(p => p.PhoneType == "Mobile")?.Number;
                                                                            if(!string.IsNullOrEmpty(mobilephone) && !string.IsNullOrWhiteSpace(mobilephone))
                                                                            {
                                                                                await _customerService.CheckPhoneNumber(mobilephone);
                                                                            }
                                                                          }
                                                                          catch
                                                                          {
                                                                            DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                                                                            {
                                                                                Title = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.ErrorTitle,
                                                                                Text = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.CheckMobilePhoneNumberError,
                                                                                ActiveButton = new DialogHelper.DialogHelperButtonArgs(FragmentWithContextProperty.Settings.Views.General.Buttons.CloseButtonCaption, (sender, dialog) => { dialog.Dismiss(); })
                                                                            }, Activity);
                                                                            // After the error dialog the field switches to the
                                                                            // Mobile phone type, with that phone's mask and
                                                                            // number, so the user sees the number that failed;
                                                                            // result stays false.
                                                                            var nextPhoneType = _phoneTypes.FirstOrDefault(p => p.Key == Core.Common.Enums.PhoneType.Mobile);
                                                                            PhoneModel phoneMobile = Model.Data.Phones.FirstOrDefault(r => r.PhoneType == nextPhoneType.Key.ToString());
                                                                            phoneMaskDelegate.Mask = phoneMobile?.PhoneMask ?? MaskHelper.GetPreferredMasks(phoneMobile?.Number ?? string.Empty, phoneMaskDelegate.Masks).FirstOrDefault();
                                                                            _etPhoneNumber.Text = FilterPhoneNumberForDisplay(phoneMobile?.Number);
                                                                            _sPhoneType.Text = nextPhoneType.Name;
                                                                            return;
                                                                          }
                                                                      }

                                                                      // Notifications are taken out of the profile before
                                                                      // it is sent and put back after the request, whether
                                                                      // the save succeeded or not.
                                                                      notifications = Model.Data.Notifications;
                                                                      Model.Data.Notifications = new List<NotificationModel>();

                                                                      var cardTokenizator = new CreditCardTokenizator();
                                                                      try
                                                                      {
                                                                          // Cards go through the tokenizator before the
                                                                          // profile is sent, and the conversion only starts
                                                                          // after the profile save has completed.
                                                                          await cardTokenizator.ProcessCards(Model.Data.CreditCards);
                                                                          await _customerService.SaveProfile(Model.Data);
                                                                          SharedHelper.IsCustomerProfileWasChanged(Activity, true);
                                                                          // Conversion is requested only when the user chose
                                                                          // to enable delivery and a route was resolved; an
                                                                          // empty route id skips it.
                                                                          if (_convertToDelivery && Model.Data.RouteID != Guid.Empty)
                                                                          {
                                                                              ConvertToDeliveryArgs args = new ConvertToDeliveryArgs
                                                                              {
                                                                                  RouteID = Model.Data.RouteID,
                                                                                  DeliveryType = (short)SelectedRouteService,
                                                                                  PickupType = (short)SelectedRouteService
                                                                              };
                                                                              await _customerService.ConvertToDelivery(args);
                                                                          }
                                                                          result = true;
                                                                      }
                                                                      catch (ClearentAPIException ex)
                                                                      {
                                                                          // A card-service error shows the configured error
                                                                          // text followed by the exception message, and leaves
                                                                          // result false; other exceptions are left to
                                                                          // RequestWrapper.
                                                                          DialogHelper.ShowAlertDialog((FragmentWithContextProperty.Settings.System.CreditCard.ClearentAPIErrorText.Value + "\n\n" + ex.Message??string.Empty).Trim(), Context);
                                                                      }
                                                                  });
            Model.Data.Notifications = notifications;
            if (result)
            {
                // The snapshot is refreshed only after a successful save, so after a failed save
                // the edits still count as changed.
                Model.DataJson = JsonConvert.SerializeObject(Model.Data);
            }
            return result;
        }

        /// <summary>
        /// Returns true at once when validation is disabled by settings, without changing any flag.
        /// Otherwise it checks, in order, the route address (only for route customers or during
        /// conversion), the primary address, then the billing address, and stops at the first
        /// failure after showing a message.
        /// </summary>
        public async Task<bool> ValidateAddress()
        {
            if (FragmentWithContextProperty.Settings.Views.General.DisableAddressValidation.Value)
            {
                return true;
            }

            SetModel();

            var valid = true;

            if (!string.IsNullOrEmpty(Model.Data.RouteName) || _convertToDelivery)
            {
                // The route address is the delivery address when one exists, otherwise the primary
                // address; it is checked only when its own flag is clear.
                if (!_isDeliveryAddressValid && !string.IsNullOrEmpty(Model.Data.DeliveryAddress?.ToString()) ||
                    !_isPrimaryAddressValid && string.IsNullOrEmpty(Model.Data.DeliveryAddress?.ToString()))
                {
                    var address = string.IsNullOrEmpty(Model.Data.DeliveryAddress?.ToString())
                        ? Model.Data.PrimaryAddress
                        : Model.Data.DeliveryAddress;

                    // This overload asks the address service to check the model and falls back to
                    // a text search; it returns null when nothing was found and shows a choice
                    // dialog when several addresses match.
                    var checkAddress = await CheckAddress(address,FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressSelectMessage.Value);
                    // Stays false until the route lookup below returns a non-empty route id.
                    valid = false;
                    var routeId = Guid.Empty;
                    if(checkAddress != null)
                    {
                        // The resolved address replaces the one that was checked. When that is the
                        // primary address, the fields are refilled from it and its flag is set.
                        if (!string.IsNullOrEmpty(Model.Data.DeliveryAddress?.ToString()))
                        {
                            Model.Data.DeliveryAddress = checkAddress;
                        }
                        else
                        {
                            Model.Data.PrimaryAddress = checkAddress;
                            RestoreFromModel();
                            _isPrimaryAddressValid = true;
                        }

                        await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
                        {
                            // CheckOneAddress copies the coordinates onto the model's route
                            // address and then looks up the route id for them.
                            routeId = await CheckOneAddress(checkAddress);
                            valid = routeId != Guid.Empty;
                        });
                    }
                    else
                    {
                        ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressInvalidMessageTitle.Value,
                           FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressInvalidMessageBody.Value);
                        return false;
                    }

                    _isDeliveryAddressValid = valid;
                    // Without a route the server setting decides. SetPendingRoute and NoAssignment
                    // accept the address with an empty route id; UseDefaultRoute and Unknown
                    // reject it. For example, with the setting "no route assignment" the delivery
                    // flag is set and RouteID becomes Guid.Empty.
                    if (!valid)
                    {
                        var method = await GetFailedRouteAssignmentMethod();

                        if(method != FailedRouteAssignmentMethod.SetPendingRoute && method != FailedRouteAssignmentMethod.NoAssignment)
                        {
                            ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressOutsideDeliveryAreaMessageTitle.Value,
                            FragmentWithContextProperty.Settings.Views.Profile.RouteAddressOutsideDeliveryAreaMessageBody.Value);
                            return false;
                        }

                        _isDeliveryAddressValid = true;
                        Model.Data.RouteID = Guid.Empty;
                        valid = true;
                    }
                    else
                    {
                        Model.Data.RouteID = routeId;
                    }
                }
            }

            // Only the existence of a match counts here; the resolved primary address is not
            // written back into the model.
            if (!_isPrimaryAddressValid)
            {
                var primaryAddress = await CheckAddress(Model.Data.PrimaryAddress.ToString(),FragmentWithContextProperty.Settings.Views.Profile.AddressSelectMessage.Value);
                valid = primaryAddress != null;
                _isPrimaryAddressValid = valid;

                if (!valid)
                {
                    // A primary address that cannot be resolved shows the same
                    // outside-delivery-area texts as a failed route check.
                    ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.RouteAddressOutsideDeliveryAreaMessageTitle.Value,
                    FragmentWithContextProperty.Settings.Views.Profile.RouteAddressOutsideDeliveryAreaMessageBody.Value);
                    return false;
                }
            }

            // A blank billing address needs no check, and its flag is left as it was.
            if (!_isBilingAddressValid)
            {
                if (!string.IsNullOrEmpty(Model.Data.BillingAddress?.ToString()))
                {
                    var checkAddress = await CheckAddress(Model.Data.BillingAddress.ToString(),FragmentWithContextProperty.Settings.Views.Profile.BillingAddressSelectMessage.Value);
                    if(checkAddress != null)
                    {
                        // The resolved billing address replaces the typed one, so the model keeps
                        // the service's version of it.
                        Model.Data.BillingAddress = checkAddress;
                        valid = true;
                        _isBilingAddressValid = true;
                    }
                    else
                    {
                        ShowMessage(FragmentWithContextProperty.Settings.Views.Profile.BillingAddressInvalidMessageTitle.Value,
                           FragmentWithContextProperty.Settings.Views.Profile.BillingAddressInvalidMessageBody.Value);
                        return false;
                    }
                }
            }

            // Every return false above comes after a dialog, and on reaching this line valid has
            // been set to true on each path through the checks.
            return valid;
        }

        //Returns null if no selected address and address if selected
        private async Task<AddressModel> CheckAddress(AddressModel address,string title)
        {
            // Returns null when nothing resolved, the only result when exactly one resolved, and
            // otherwise the result the user picks from a dialog listing each candidate's Address1.
            // The TaskCompletionSource bridges the dialog callback back into this async method;
            // TrySetResult ignores any further taps after the first.
            var validationResult = new TaskCompletionSource<AddressModel>();
            AddressModel[] resolvedAddress = null;

            await RequestWrapper.ExecuteRequest(Activity,
                async helper => await ResolveAddress(address, addList => { resolvedAddress = addList; }));

            if (resolvedAddress == null)
            {
                return null;
            }

            // For example, three candidates show three Address1 lines; tapping the second
            // completes the task with resolvedAddress[1].
            if (resolvedAddress.Length > 1)
            {
                ProfileAddressDialog.CreateDialog(resolvedAddress.Select(model => model.Address1).ToList(), Activity, title,
                    i => { validationResult.TrySetResult(resolvedAddress[i]); }).Show();
            }
            else
            {
                return resolvedAddress[0];
            }

            return await validationResult.Task;
        }

        //Returns null if no selected address and address if selected
        private async Task<AddressModel> CheckAddress(string address,string title)
        {
            // Same flow as the model overload, but the lookup is a text search on the given
            // string; primary and billing checks use this version.
            var validationResult = new TaskCompletionSource<AddressModel>();
            AddressModel[] resolvedAddress = null;
            await RequestWrapper.ExecuteRequest(Activity,
                async helper => await ResolveAddress(address, addList => { resolvedAddress = addList; }));

            if (resolvedAddress == null)
            {
                return null;
            }

            if (resolvedAddress.Length > 1)
            {
                ProfileAddressDialog.CreateDialog(resolvedAddress.Select(model => model.Address1).ToList(), Activity,title,
                    i => { validationResult.TrySetResult(resolvedAddress[i]); }).Show();
            }
            else
            {
                return resolvedAddress[0];
            }

            return await validationResult.Task;
        }

        /// <summary>
        /// Dialog shown when a route customer with open orders tries to change the route address.
        /// </summary>
        private void ShowCantEditMessage()
        {
            DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
            {
                Title = FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressCaption,
                Text = FragmentWithContextProperty.Settings.Views.Profile.DeliveryAddressModifiedMessage,
                ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption)
            }, Activity);
        }

        /// <summary>
        /// Both coordinates zero means the address has no location, so a message is shown and no
        /// route is looked up. Otherwise the coordinates are copied onto the delivery address, or
        /// onto the primary address when there is no delivery address; the validate button's
        /// latitude test later reads them from there.
        /// </summary>
        private async Task<Guid> CheckOneAddress(AddressModel address)
        {
            if (address.Latitude == 0 && address.Longitude == 0)
            {
                ShowMessage(FragmentWithContextProperty.Settings.Views.Signup.AddressInvalidMessageTitle.Value,
                    FragmentWithContextProperty.Settings.Views.Signup.AddressInvalidMessageBody.Value);
                return Guid.Empty;
            }

            var addressToUpdate = string.IsNullOrEmpty(Model.Data.DeliveryAddress?.ToString())
                ? Model.Data.PrimaryAddress
                : Model.Data.DeliveryAddress;
            addressToUpdate.Longitude = address.Longitude;
            addressToUpdate.Latitude = address.Latitude;

            // Only route customers and counter customers allowed to switch look up a route;
            // everyone else gets Guid.Empty, which ValidateAddress treats as no route.
            if (!string.IsNullOrEmpty(Model.Data.RouteName) || _isEnableDelivery)
            {
                return await ResolveRoute(Convert.ToDouble(addressToUpdate.Latitude), Convert.ToDouble(addressToUpdate.Longitude));
            }
            else
            {
                return Guid.Empty;
            }
            
        }

        /// <summary>
        /// One-button OK dialog shared by every validation message.
        /// </summary>
        private void ShowMessage(string title, string message)
        {
            DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
            {
                Title = title,
                Text = message,
                ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption)
            }, Activity);
        }

        /// <summary>
        /// Calls the handler only when the query is non-empty and the search returns at least one
        /// address, so a caller's result array stays null otherwise. A result whose text equals the
        /// query, ignoring case, is passed on alone; with no exact match, every result is passed
        /// on.
        /// </summary>
        private async Task ResolveAddress(string searchQuery, Action<AddressModel[]> handler)
        {
            if (!string.IsNullOrEmpty(searchQuery))
            {
                var addresses = await FragmentWithContextProperty.VELRENIAApp.Services.Address.GetAddress(searchQuery);
                if (addresses != null && addresses.Any())
                {
                    var addList = addresses.Select(search => new AddressModel
                                                             {
                                                                 Address1 = search.Address1,
                                                                 Address2 = search.Address2,
                                                                 State = search.State,
                                                                 City = search.City,
                                                                 Zip = search.Zip,
                                                                 Latitude = search.Latitude,
                                                                 Longitude = search.Longitude,
                                                                 Addressee = search.Addressee
                                                             }).ToArray();

                    // For example, a query "1 High St" with a result whose ToString gives "1 high
                    // st" counts as an exact match, so no choice dialog is needed.
                    AddressModel selected = addList.FirstOrDefault(a => searchQuery.Equals(a.ToString(), StringComparison.OrdinalIgnoreCase));

                    if (selected == null)
                    {
                        handler(addList);
                    }
                    else
                    {
                        handler(new[] { selected });
                    }
                }
            }
        }

        /// <summary>
        /// Asks the address service to check the model directly and passes its single result on. A
        /// network-connection exception is rethrown so RequestWrapper handles it; any other failure
        /// falls back to a text search on the address's string form.
        /// </summary>
        private async Task ResolveAddress(AddressModel address, Action<AddressModel[]> handler)
        {
            try
            {
                var addressList = new List<AddressModel>();

                AddressModel resultAddress = await FragmentWithContextProperty.VELRENIAApp.Services.Address.CheckAddress(address, true);
                addressList.Add(resultAddress);

                handler?.Invoke(addressList.ToArray());
            }
            catch (SPOTAPINetworkConnectException ex)
            {
                throw ex;
            }
            catch (Exception)
            {
                await ResolveAddress(address.ToString(), handler);
            }

        }

        /// <summary>
        /// Looks up the route for a point; a null result or an API exception both become
        /// Guid.Empty, which callers read as no route.
        /// </summary>
        private async Task<Guid> ResolveRoute(double latitude, double longitude)
        {
            try
            {
                var result = await _customerService.GetRouteID(new SYTANOR.Mobile.Client.Core.Services.SPOTAPI.Models.GeoLocation { Latitude = latitude, Longitude = longitude });
                return result == null ? Guid.Empty : (Guid)result;
            }
            catch (SPOTAPIException)
            {
                return Guid.Empty;
            }

        }

        /// <summary>
        /// Strips phone numbers to digits first, which changes the model, then compares the
        /// serialized model with the snapshot. Any difference in the JSON counts, including a new
        /// card order or a preference added by OnChangePreference.
        /// </summary>
        private bool IsDataChanged()
        {
            LesstInPhoneOnlyNumber(Model.Data);
            if (JsonConvert.SerializeObject(Model.Data) != Model.DataJson)
            {
                return true;
            }

            return false;
        }

        protected override void RestoreFromModel()
        {
            // Nothing is drawn until the model has data and the base reports the views are usable;
            // callers may run this both before and after loading.
            if (Model?.Data == null || IsNotReadyWork)
            {
                return;
            }

            ProfileModel model = Model.Data;

            // Derived from the model each time, so a profile that gains a route name stops being
            // eligible for the switch.
            _isEnableDelivery = FragmentWithContextProperty.Settings.Views.General.AllowSwitchingFromCounterToRoute.Value
                && String.IsNullOrEmpty(model.RouteName);

            _etFirstName.Text = model.FirstName;
            _etLastName.Text = model.LastName;
            _etEmail.Text = model.EmailAddress;

            UpdateDateField();

            // Only the first phone is shown. Its stored mask wins; otherwise the first preferred
            // mask for its number is used. The label comes from its PhoneType string, and stays
            // empty when the string names no known type.
            var firstPhone = model.Phones.FirstOrDefault();
            var defaultMask = MaskHelper.GetPreferredMasks(firstPhone?.Number ?? string.Empty, phoneMaskDelegate.Masks).FirstOrDefault();
            phoneMaskDelegate.Mask = firstPhone?.PhoneMask ?? defaultMask;
            _etPhoneNumber.Text = FilterPhoneNumberForDisplay(firstPhone?.Number);

            _sPhoneType.Text = "";
            if (firstPhone != null)
            {
                PhoneType phoneTypeIndex = GetPhoneType(firstPhone.PhoneType);
                if (phoneTypeIndex != null)
                {
                    _sPhoneType.Text = phoneTypeIndex.Name;
                }
            }
            else
            {
                // A profile without phones starts on the Mobile type, so a number typed into the
                // empty field is saved as Mobile.
                PhoneType phoneTypeIndex = _phoneTypes.First(r => r.Key == Core.Common.Enums.PhoneType.Mobile);
                _sPhoneType.Text = phoneTypeIndex.Name;

            }

            AddressModel address = model.PrimaryAddress;
            if (address != null)
            {
                _etAddressLine1.Text = address.Address1;
                _etAddressLine2.Text = address.Address2;
                // Outside the USA the model's State goes into _etCity and its City into _etSuburb,
                // matching the field mapping in SetModel.
                if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value != "USA")
                {
                    _etCity.Text = address.State;
                    _etSuburb.Text = address.City;
                }
                else
                {
                    _etCity.Text = address.City;
                    _etState.Text = address.State;
                }
                _etZipCode.Text = address.Zip;
            }

            // && binds tighter than ||, so this is (button not hidden and the customer has a
            // route) or a conversion in progress; a conversion shows the delivery button even when
            // settings hide it.
            bool showEnableDelivery = !FragmentWithContextProperty.Settings.Views.Profile.HideDeliveryAddressButton.Value && !string.IsNullOrEmpty(model?.RouteName) || _convertToDelivery;
            // The billing button is offered only to customers with IsAR set, unless settings hide
            // it.
            bool showBillingAddressButton = !FragmentWithContextProperty.Settings.Views.Profile.HideBillingAddressButton.Value && (model?.IsAR == true);

            _llAddressButtonContainer.Visibility = showEnableDelivery || showBillingAddressButton ? ViewStates.Visible : ViewStates.Gone;
            // The divider between the two buttons appears only when both are shown.
            _dividerAddress.Visibility = showEnableDelivery && showBillingAddressButton ? ViewStates.Visible : ViewStates.Gone;

            _btnDeliveryAddress.Visibility = showEnableDelivery ? ViewStates.Visible : ViewStates.Gone;
            _btnBillingAddress.Visibility = showBillingAddressButton ? ViewStates.Visible : ViewStates.Gone;
            _btnDeliveryEnable.Visibility = _isEnableDelivery && !_convertToDelivery && _isEditMode ? ViewStates.Visible : ViewStates.Gone;

            _rlRouteService.Visibility = _isEnableDelivery && _isEditMode ? ViewStates.Visible : ViewStates.Gone;


            SetCreditCardAdapter();


            // Rows are rebuilt from scratch on every restore: store, optional cash balance,
            // optional AR totals, optional rewards, then one row per server preference.
            var preferenceHolders = new List<ProfilePreferenceViewModel>();

            preferenceHolders.Add(new ProfilePreferenceViewModel
            {
                Title = FragmentWithContextProperty.Settings.Views.Profile.RetailCustomerCaption.Value,
                Value = this.Model.Data.StoreName,
                Action = (item) =>
                {
                    // The store row is always listed, but tapping it opens the store picker only
                    // when settings allow changing the home store; the result returns under the
                    // store request code.
                    if (FragmentWithContextProperty.Settings.Views.Profile.AllowChangingHomeStore.Value)
                    {
                        SelectStoresActivity.Open(Activity, _selectStoreRequestCode, Model.Data.AccountNodeID.ToString());
                    }
                }
            });

            if (!FragmentWithContextProperty.Settings.Views.Profile.HideCashBalance.Value)
            {
                preferenceHolders.Add(new ProfilePreferenceViewModel
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.CashBalanceCaption.Value,
                    Value = this.Model.Data.CashCreditBalance.ToString("0.00")
                });
            }


            if (model.IsAR && !FragmentWithContextProperty.Settings.Views.Profile.HideARTotals.Value)
            {
                preferenceHolders.Add(new ProfilePreferenceViewModel
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.ARTotalsCaption.Value,
                    Value = this.Model.Data.ARBalance.ToString("0.00")
                });
                preferenceHolders.Add(new ProfilePreferenceViewModel
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.AROverdueThirtyCaption.Value,
                    Value = this.Model.Data.ARBilled30.ToString("0.00")
                });
                preferenceHolders.Add(new ProfilePreferenceViewModel
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.AROverdueSixtyCaption.Value,
                    Value = this.Model.Data.ARBilled60.ToString("0.00")
                });
                preferenceHolders.Add(new ProfilePreferenceViewModel
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.AROverdueNinetyCaption.Value,
                    Value = this.Model.Data.ARBilled90.ToString("0.00")
                });
            }

            if (!FragmentWithContextProperty.Settings.Views.Profile.HideRewardBalance.Value)
            {
                preferenceHolders.Add(new ProfilePreferenceViewModel
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.RewardBalanceCaption.Value,
                    Value = string.Format(FragmentWithContextProperty.Settings.Views.Profile.RewardPointsCaption, this.Model.Data.FBGoal.HasValue ? $"{(int)this.Model.Data.FBPoints}/{(int)this.Model.Data.FBGoal.Value}" : $"{(int)this.Model.Data.FBPoints}")
                });
            }

            // Each preference definition from the server is matched to the customer's value by
            // name, ignoring case. SelectedValue is the value's index in the allowed list, or -1
            // when it is not in the list.
            foreach (PreferenceModel preference in Model.PreferenceModels)
            {
                ProfilePreferenceModel profilePreference = this.Model.Data.Preferences.FirstOrDefault(p => p.Name.Equals(preference.Name, StringComparison.OrdinalIgnoreCase));
                if (profilePreference != null)
                {
                    preferenceHolders.Add(new ProfilePreferenceViewModel
                    {
                        Id = preference.Name,
                        Title = profilePreference.Name,
                        Value = profilePreference.Value,
                        SelectedValue = preference.Values.FindIndex(f => f.Equals(profilePreference.Value)),
                        Values = preference.Values,
                        Action = OnChangePreference
                    });
                }
                else
                {
                    // With no stored value the row shows the first allowed value, but the model
                    // gains no entry until the user changes it in OnChangePreference.
                    preferenceHolders.Add(new ProfilePreferenceViewModel
                    {
                        Id = preference.Name,
                        Title = preference.Name,
                        Value = preference.Values[0],
                        SelectedValue = 0,
                        Values = preference.Values,
                        Action = OnChangePreference
                    });
                }
            }

            var adapter = new PreferenceAdapter(Activity, preferenceHolders);
            // Edit mode is applied when the adapter is created, because SetEditMode may already
            // have run before this restore.
            adapter.SetEditMode(_isEditMode);
            _lvPreferences.Adapter = adapter;

           
            // Locker details appear only for pickup-and-delivery customers, unless settings hide
            // the PIN field.
            if (!FragmentWithContextProperty.Settings.Views.Profile.HideLockerPinField.Value && Model.Data.CleaningService == CleaningServiceType.PickupDelivery)
            {
                // Only the exact string "Y" shows the Yes caption; a null, empty or any other
                // value shows No.
                string yesNoLocker = !string.IsNullOrEmpty(Model.Data.Locker) && Model.Data.Locker.Equals("Y") ? FragmentWithContextProperty.Settings.Views.General.Buttons.YesButtonCaption.Value : FragmentWithContextProperty.Settings.Views.General.Buttons.NoButtonCaption.Value;
                _serviceType.Text = FragmentWithContextProperty.Settings.Views.General.InputFields.LockerHint.Value + ": " + yesNoLocker;
                _dividerService.Visibility = ViewStates.Visible;
                _serviceType.Visibility = ViewStates.Visible;
                _servicePin.Visibility = ViewStates.Visible;
            }
            else
            {
                _dividerService.Visibility = ViewStates.Gone;
                _serviceType.Visibility = ViewStates.Gone;
                _servicePin.Visibility = ViewStates.Gone;
            }
            // The PIN is filled in even while the field is hidden, so SetModel writes the same
            // value back and does not wipe it.
            _servicePin.Text = Model.Data.LockerPIN;

            // The list's height is set to rows times (row height plus divider height) so it is
            // tall enough for every row without scrolling itself; for example, 6 rows at 48 px
            // with 1 px dividers give 294 px.
            int totalCountRows = _lvPreferences.Adapter.Count;
            int totalHeightRow = totalCountRows * Resources.GetDimensionPixelSize(Resource.Dimension.item_title_height);
            int totalDividerHeight = totalCountRows * Resources.GetDimensionPixelSize(Resource.Dimension.item_divider_height);


            _lvPreferences.LayoutParameters.Height = totalHeightRow + totalDividerHeight;


            _lvPreferences.Invalidate();
        }

        private void OnChangePreference(ProfilePreferenceViewModel model)
        {
            // A preference the customer has no value for yet (shown with its first value) is added.
            if (!this.Model.Data.Preferences.Any(preferenceModel => preferenceModel.Name.Equals(model.Id)))
            {
                this.Model.Data.Preferences.Add(new ProfilePreferenceModel { Name = model.Id });
            }

            // Name matching here is case-sensitive, while RestoreFromModel matches names ignoring
            // case; every entry whose name equals the Id gets the new value.
            this.Model.Data.Preferences.ForEach(preferenceModel =>
            {
                if (preferenceModel.Name.Equals(model.Id))
                {
                    preferenceModel.Value = model.Value;
                }
            });
        }

        /// <summary>
        /// Routes each child-screen result by request code. Apart from the card codes, each branch
        /// acts only on Result.Ok, so a cancelled editor leaves the model unchanged.
        /// </summary>
        public override void OnActivityResult(int requestCode, Result resultCode, Intent data)
        {
            if (requestCode == _creditCardRequestCode || requestCode == _creditCardForDeliveryRequestCode)
            {
                List<CreditCardModel> cards = CreditCardActivity.GetCreditCardFromIntent(data).ToList();

                // The list is replaced and the adapter rebuilt only when the returned cards differ
                // from the current ones.
                if (!IsSame(cards, Model.Data.CreditCards))
                {
                    Model.Data.CreditCards = cards;
                    SetCreditCardAdapter();
                }

                // After cards were added for delivery, EnableDelivery checks again; if there is
                // still no usable primary card, it shows the add-card dialog once more.
                if (requestCode == _creditCardForDeliveryRequestCode)
                {
                    EnableDelivery();
                }
            }

            if (requestCode == _billingAddressRequestCode && resultCode == Result.Ok)
            {
                AddressModel addressModel = AddressActivity.GetAddressModelFromIntent(data);
                // &= keeps an already-clear flag clear, and clears a set one when the text
                // differs. For example, stored "1 High St" returned as "1 High Street" makes the
                // billing address need validation.
                if (addressModel.ToString().IsNotEmpty())
                {
                    _isBilingAddressValid &= Model.Data.BillingAddress?.ToString() == addressModel.ToString();
                }
                else
                {
                    // An empty billing address has nothing to validate, so the flag is set.
                    _isBilingAddressValid = true;
                }
                Model.Data.BillingAddress = addressModel;
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "BILLING_ADRESS"));
            }

            if (requestCode == _deliveryAddressRequestCode && resultCode == Result.Ok)
            {
                AddressModel addressModel = AddressActivity.GetAddressModelFromIntent(data);

                if (addressModel.ToString().IsNotEmpty())
                {
                    _isDeliveryAddressValid &= Model.Data.DeliveryAddress?.ToString() == addressModel.ToString();
                }
                else
                {
                    // Clearing the delivery address makes the primary address the route address
                    // again, so the primary flag is cleared to force a route check.
                    _isDeliveryAddressValid = true;
                    _isPrimaryAddressValid = false;
                }
                Model.Data.DeliveryAddress = addressModel;
                // Validation starts without being awaited, so the event below is logged before it
                // finishes, and any dialogs it shows appear afterwards.
                ValidateAddress();
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "DELIVERY_ADRESS"));
            }

            if (requestCode == _deliveryAddressEnableRequestCode && resultCode == Result.Ok)
            {
                AddressModel addressModel = AddressActivity.GetAddressModelFromIntent(data);

                if (addressModel.ToString().IsNotEmpty())
                {
                    _isDeliveryAddressValid &= Model.Data.DeliveryAddress?.ToString() == addressModel.ToString();
                }
                else
                {
                    _isDeliveryAddressValid = true;
                }

                Model.Data.DeliveryAddress = addressModel;
                // Runs the validate-button flow straight away so the user learns whether the new
                // delivery address can get a route.
                BtnValidateAddressOnClick(null, null);
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "ENABLE_DELIVERY"));
            }

            if (requestCode == _instructionRequestCode && resultCode == Result.Ok)
            {
                ProfileSpecialInstructionsModel model = ProfileSpecialInstructionsActivity.GeSpecialInstructioModelFromIntent(data);

                // Customers not eligible for the switch update pickup, delivery and cleaning
                // instructions; eligible counter customers update only cleaning instructions,
                // matching what the instructions screen was told through IsCounter.
                if (!_isEnableDelivery)
                {
                    var pickupSpecialInstruction = model.PickupSpecialInstruction;
                    var deliverySpecialInstruction = model.DeliverySpecialInstruction;
                    var cleaningInstructions = model.CleaningInstructions;

                    Model.Data.RouteInfo.PickupInstructions = pickupSpecialInstruction;
                    Model.Data.RouteInfo.DeliveryInstructions = deliverySpecialInstruction;
                    Model.Data.CleaningInstructions = cleaningInstructions;
                }
                else
                {
                    var cleaningInstructions = model.CleaningInstructions;
                    Model.Data.CleaningInstructions = cleaningInstructions;
                }

                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "SPECIAL_INSTRUCTIONS"));
            }

            if (requestCode == _selectStoreRequestCode && resultCode == Result.Ok && data != null)
            {
                SelectStoresActivity.SelectedStoreModel storeModel = SelectStoresActivity.GetSelectStoreModel(data);
                Model.Data.StoreName = storeModel.StoreName;
                Model.Data.AccountNodeID = storeModel.StoreId;
                // Re-rendering updates the store row with the new store name.
                RestoreFromModel();
            }
        }

        /// <summary>
        /// Returns 0 without asking when not editing, when no snapshot exists, or when neither the
        /// model nor the fields differ from what was saved. Otherwise it asks whether to save: Yes
        /// gives 1 on success and -1 when validation or saving fails; No gives 0.
        /// </summary>
        public async Task<int> ConfirmExit()
        {
            // IsDataChanged compares model with snapshot, and IsDataCached compares fields with
            // model; edits still sitting only in the fields are caught by the second.
            if (!_isEditMode || Model.DataJson == null || (!IsDataChanged() && !IsDataCached()))
            {
                return await Task.FromResult(0).ConfigureAwait(false);
            }

            TaskCompletionSource<int> tks = new TaskCompletionSource<int>();

            DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
            {
                Title = FragmentWithContextProperty.Settings.Views.Profile.ProfileModifiedTitle,
                Text = FragmentWithContextProperty.Settings.Views.Profile.ProfileModifiedMessage,
                ActiveButton = new DialogHelper.DialogHelperButtonArgs
                {
                    Text = FragmentWithContextProperty.Settings.Views.General.Buttons.YesButtonCaption,
                    OnClick = async (sender, dialog) =>
                        {
                            dialog.Dismiss();
                            bool result = false;
                            SetModel();
                            if (_isBilingAddressValid && _isPrimaryAddressValid && _isDeliveryAddressValid &&
                                Model.Data.DeliveryAddress?.Latitude != 0 &&
                                Model.Data.DeliveryAddress?.Longitude != 0)
                            {
                                result = await Save();
                                tks.SetResult(result ? 1 : -1);
                            }
                            else
                            {
                                bool isValid = await ValidateAddress();
                                if (isValid && _isBilingAddressValid && _isPrimaryAddressValid && _isDeliveryAddressValid)
                                {
                                    result = await Save();
                                    tks.SetResult(result ? 1 : -1);
                                }
                                else
                                {
                                    // Validation failed and its dialog has already been shown, so
                                    // the caller gets -1 without a save being attempted.
                                    tks.TrySetResult(-1);
                                }
                            }
                        }
                },
                NegativeButton =
                    new DialogHelper.DialogHelperButtonArgs(FragmentWithContextProperty.Settings.Views.General.Buttons.NoButtonCaption,
                        (sender, dialog) =>
                        {
                            dialog.Dismiss();
                            tks.SetResult(0);
                        })
            }, Activity);
            return await tks.Task;
        }

        /// <summary>
        /// Two lists are equal when they hold the same number of cards and every card in the first
        /// has a match in the second on number, deleted flag, primary flag, expiration and new-card
        /// flag. For example, changing only the primary card makes them differ.
        /// </summary>
        private bool IsSame(List<CreditCardModel> first, List<CreditCardModel> second)
        {
            if (first.Count != second.Count)
            {
                return false;
            }

            int common = first.Count(r => second.Exists(s => r.CardNumber == s.CardNumber &&
                                                      r.MarkDeleted == s.MarkDeleted &&
                                                      r.SetPrimary == s.SetPrimary &&
                                                      r.CardExpiration == s.CardExpiration &&
                                                      r.IsNewCard == s.IsNewCard));

            if (common != second.Count)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Builds a new adapter for the current card list and edit mode and attaches the remove,
        /// select and reorder handlers. The separator is shown only when there is at least one
        /// card.
        /// </summary>
        private void SetCreditCardAdapter()
        {
            if (Model?.Data == null)
            {
                return;
            }

            var adapter = new SYTANOR.Mobile.Client.Android.UI.CreditCard.Adapter.CreditCardAdapter(_rvCreditCards, Model.Data.CreditCards, _isEditMode);
            _rvCreditCards.SetLayoutManager(new StaggeredGridLayoutManager(1, StaggeredGridLayoutManager.Vertical));
            _rvCreditCards.SetItemAnimator(new DefaultItemAnimator());
            _rvCreditCards.SetAdapter(adapter);
            _sCreditCards.Visibility = Model.Data.CreditCards.Any() ? ViewStates.Visible : ViewStates.Gone;
            adapter.OnRemove = (item) =>
            {
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.RemoveCreditCardMessage,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs(
                        FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption,
                        (btnOk, dialog) =>
                        {
                            CreditCardModel removeItem = item.Model;
                            bool removeItemSetPrimary = removeItem.SetPrimary;
                            // A card never saved is removed outright. A saved card is only marked
                            // deleted and loses primary, so the server can be told to delete it.
                            if (removeItem.IsNewCard)
                            {
                                CreditCardModel card = Model.Data.CreditCards.FirstOrDefault(c => c == removeItem);
                                Model.Data.CreditCards.Remove(card);
                            }
                            else
                            {
                                removeItem.SetPrimary = false;
                                removeItem.MarkDeleted = true;
                            }
                            // When the removed card was primary, the first card not marked deleted
                            // becomes primary.
                            if (removeItemSetPrimary && Model.Data.CreditCards.Any())
                            {
                                Model.Data.CreditCards.ForEach(c => c.SetPrimary = false);
                                CreditCardModel newPrimaryCard = Model.Data.CreditCards.FirstOrDefault(c => !c.MarkDeleted);
                                if (newPrimaryCard != null)
                                {
                                    newPrimaryCard.SetPrimary = true;
                                }
                            }
                            // Cards still live are numbered 1, 2, 3... in list order and deleted
                            // ones get 0. For example, removing saved primary A from A, B, C gives
                            // A 0, B 1 and primary, C 2.
                            int ordinal = 1;
                            foreach (var creditcard in Model.Data.CreditCards)
                            {
                                if (!creditcard.MarkDeleted)
                                {
                                    creditcard.CardOrdinal = ordinal++;
                                }
                                else
                                {
                                    creditcard.CardOrdinal = 0;
                                }
                            }
                            adapter.Update(Model.Data.CreditCards);
                            adapter.NotifyDataSetChanged();
                            dialog.Dismiss();
                            SetListViewHeight(_rvCreditCards);
                        }),
                    NegativeButton = DialogHelper.DialogHelperButtonArgs.CreateCancelButton()
                }, Context);
            };

            adapter.OnSelect = () =>
            {
                new CreditCardSelectDialog(Context, Model.Data.CreditCards, (selectedCard) =>
                {
                    Model.Data.CreditCards.ForEach(c => c.SetPrimary = false);
                    // Cards are matched on number and expiration joined into one string, because
                    // the dialog may hand back a different object for the same card.
                    CreditCardModel selectedModel = Model.Data.CreditCards.FirstOrDefault(c => c.CardNumber + c.CardExpiration == selectedCard.CardNumber + selectedCard.CardExpiration);
                    selectedModel.SetPrimary = true;
                    // The chosen card is moved to the front and the ordinals are renumbered, so
                    // list order, primary flag and ordinal agree.
                    Model.Data.CreditCards.Remove(selectedModel);
                    Model.Data.CreditCards.Insert(0, selectedModel);
                    int ordinal = 1;
                    foreach (var creditcard in Model.Data.CreditCards)
                    {
                        if (!creditcard.MarkDeleted)
                        {
                            creditcard.CardOrdinal = ordinal++;
                        }
                        else
                        {
                            creditcard.CardOrdinal = 0;
                        }
                    }
                    adapter.Update(Model.Data.CreditCards);
                }).Show();
            };

            // The adapter's list includes header rows, which are skipped. The first card row
            // becomes primary, and each card row's rank in list order is copied onto the model
            // card with the same number and expiration.
            adapter.ReorderHappened += (sender, list) =>
            {
                var primaryCard = list.FirstOrDefault(c => !c.IsHeader);
                var primaryModel = Model.Data.CreditCards.FirstOrDefault(c => c.CardNumber + c.CardExpiration == primaryCard.Model.CardNumber + primaryCard.Model.CardExpiration);

                Model.Data.CreditCards.ForEach(c => c.SetPrimary = false);
                list.ForEach(c => { if (!c.IsHeader) { c.Model.SetPrimary = false; } });
                primaryCard.Model.SetPrimary = true;
                primaryModel.SetPrimary = true;
                
                var rank = 1;
                foreach (var card in list.Where(c => !c.IsHeader))
                {
                    primaryModel = Model.Data.CreditCards.FirstOrDefault(c => c.CardNumber + c.CardExpiration == card.Model.CardNumber + card.Model.CardExpiration);
                    card.Model.CardOrdinal = rank++;
                    if(primaryModel != null)
                    {
                        primaryModel.CardOrdinal = card.Model.CardOrdinal;
                    }
                }
            };

            SetListViewHeight(_rvCreditCards);
        }

        /// <summary>
        /// Only asks for a new layout pass after the card list changes; no height is calculated
        /// here.
        /// </summary>
        private void SetListViewHeight(RecyclerView listView)
        {
            listView.RequestLayout();
        }

        /// <summary>
        /// Parses the stored type name ignoring case, so "mobile" finds the Mobile entry; an
        /// unknown name returns null.
        /// </summary>
        private PhoneType GetPhoneType(string phoneTypeName)
        {
            if (Enum.TryParse(phoneTypeName, true, out Core.Common.Enums.PhoneType phoneTypeKey))
            {
                return _phoneTypes.FirstOrDefault(r => r.Key == phoneTypeKey);
            }

            return null;
        }

        /// <summary>
        /// Moves to the type after the one shown, wrapping around. With five types, Other at index
        /// 4 gives 5, which wraps to 0 (Mobile); a label matching no type gives -1 + 1 = 0.
        /// </summary>
        private void ShowNextPhoneType()
        {
            int index = _phoneTypes.FindLastIndex(r => r.Name == _sPhoneType.Text) + 1;
            if (index >= _phoneTypes.Count)
            {
                index = 0;
            }

            // The shown number is stored under its own type before the field switches, so nothing
            // typed is lost.
            SaveCurrentPhoneNumber();

            PhoneType nextPhoneType = _phoneTypes[index];
            PhoneModel phone = Model.Data.Phones.FirstOrDefault(r => r.PhoneType == nextPhoneType.Key.ToString());

            phoneMaskDelegate.Mask = phone?.PhoneMask ?? MaskHelper.GetPreferredMasks(phone?.Number ?? string.Empty, phoneMaskDelegate.Masks).FirstOrDefault();
            _etPhoneNumber.Text = FilterPhoneNumberForDisplay(phone?.Number);
            _sPhoneType.Text = nextPhoneType.Name;
        }

        /// <summary>
        /// Writes the field and the current mask into the phone entry for the type shown, creating
        /// the entry if needed. A blank field removes the entry from the list, so blank numbers are
        /// not saved; the assignments after that touch only the removed object.
        /// </summary>
        private void SaveCurrentPhoneNumber()
        {
            int index = _phoneTypes.FindLastIndex(r => r.Name == _sPhoneType.Text);
            if (index == -1)
            {
                return;
            }
            PhoneType currentPhoneType = _phoneTypes[index];
            PhoneModel currentPhone = Model.Data.Phones.FirstOrDefault(r => r.PhoneType == currentPhoneType.Key.ToString());
            if (currentPhone == null)
            {
                currentPhone = new PhoneModel
                {
                    PhoneType = currentPhoneType.Key.ToString()
                };
                Model.Data.Phones.Add(currentPhone);
            }

            if (string.IsNullOrWhiteSpace(_etPhoneNumber.Text))
            {
                Model.Data.Phones.Remove(currentPhone);
            }

            currentPhone.Number = _etPhoneNumber.Text;
            currentPhone.PhoneMask = phoneMaskDelegate.Mask;
        }

        /// <summary>
        /// Cycles only through phones the model already holds, in list order, and wraps after the
        /// last one. Single requires the label to match exactly one type name.
        /// </summary>
        private void ShowNextSavedPhoneType()
        {
            if (Model.Data.Phones.Count > 0)
            {
                PhoneType phoneType = _phoneTypes.Single(r => r.Name == _sPhoneType.Text);
                int index = Model.Data.Phones.FindLastIndex(r => r.PhoneType == phoneType.Key.ToString()) + 1;
                if (index >= Model.Data.Phones.Count)
                {
                    index = 0;
                }

                string nextPhoneType = Model.Data.Phones[index].PhoneType;

                PhoneType newTypePhone = GetPhoneType(nextPhoneType);
                PhoneModel phoneModel = Model.Data.Phones[index];

                phoneMaskDelegate.Mask = phoneModel.PhoneMask ?? MaskHelper.GetPreferredMasks(FilterPhoneNumberForDisplay(phoneModel.Number), phoneMaskDelegate.Masks).FirstOrDefault();
                _etPhoneNumber.Text = FilterPhoneNumberForDisplay(phoneModel.Number);
                _sPhoneType.Text = newTypePhone.Name;
            }
        }

        /// <summary>
        /// Returns the number with '(' and ')' passed to RemoveChars, for display in the phone
        /// field.
        /// </summary>
        private string FilterPhoneNumberForDisplay(string phoneNumber)
        {
            return phoneNumber.RemoveChars('(', ')');
        }

        /// <summary>
        /// In edit mode this opens the instructions screen with the current instructions and flags.
        /// In read-only mode it builds one text from the non-blank sections, with each section
        /// title in bold, or shows the empty-instructions message when there are none.
        /// </summary>
        private void ShowSpecialDialog()
        {
            if (_isEditMode)
            {
                var intent = new Intent(Activity, typeof(ProfileSpecialInstructionsActivity));

                ProfileSpecialInstructionsActivity.SetSpecialInstructionToIntent(intent, new ProfileSpecialInstructionsModel
                {
                    DeliverySpecialInstruction = Model.Data.RouteInfo.DeliveryInstructions,
                    PickupSpecialInstruction = Model.Data.RouteInfo.PickupInstructions,
                    IsEditMode = _isEditMode,
                    IsDeliveryOnDemand = Model.Data.RouteInfo.DeliveryType == 1,
                    IsPickupOnDemand = Model.Data.RouteInfo.PickupType == 1,
                    IsCounter = _isEnableDelivery,
                    CleaningInstructions = Model.Data.CleaningInstructions
                });
                StartActivityForResult(intent, _instructionRequestCode);

            }
            else
            {
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "SPECIAL_INSTRUCTIONS"));

                var sb = new StringBuilder();
                var boldStrings = new List<string>();
                // Pickup and delivery sections are shown only to customers not eligible for the
                // switch, matching what OnActivityResult lets each group edit.
                if (!_isEnableDelivery)
                {
                    if (!string.IsNullOrWhiteSpace(Model.Data.RouteInfo.PickupInstructions))
                    {
                        string pickupTitle = FragmentWithContextProperty.Settings.Views.Profile.PickupInstructionsCaption.Value;
                        sb.AppendLine(pickupTitle + "\n");
                        sb.AppendLine(Model.Data.RouteInfo.PickupInstructions + "\n");
                        boldStrings.Add(pickupTitle);
                    }
                    if (!string.IsNullOrWhiteSpace(Model.Data.RouteInfo.DeliveryInstructions))
                    {
                        string deliveryTitle = FragmentWithContextProperty.Settings.Views.Profile.DeliveryInstructionsCaption.Value;
                        sb.AppendLine(deliveryTitle + "\n");
                        sb.AppendLine(Model.Data.RouteInfo.DeliveryInstructions + "\n");
                        boldStrings.Add(deliveryTitle);
                    }
                    if (!string.IsNullOrWhiteSpace(Model.Data.CleaningInstructions))
                    {
                        string cleaningTitle = FragmentWithContextProperty.Settings.Views.Profile.CleaningInstructionsCaption.Value;
                        sb.AppendLine(cleaningTitle + "\n");
                        sb.AppendLine(Model.Data.CleaningInstructions + "\n");
                        boldStrings.Add(cleaningTitle);
                    }
                }
                else
                {
                    if (!string.IsNullOrWhiteSpace(Model.Data.CleaningInstructions))
                    {
                        string cleaningTitle = FragmentWithContextProperty.Settings.Views.Profile.CleaningInstructionsCaption.Value;
                        sb.AppendLine(cleaningTitle + "\n");
                        sb.AppendLine(Model.Data.CleaningInstructions + "\n");
                        boldStrings.Add(cleaningTitle);
                    }
                }

                if (string.IsNullOrWhiteSpace(sb.ToString()))
                {
                    sb.AppendLine(FragmentWithContextProperty.Settings.Views.Profile.SpecialInstructionsEmptyMessage.Value);
                }

                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.SpecialInstructionsCaption.Value,
                    Text = sb.ToString(),
                    BoldTexts = boldStrings,
                    ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption)
                }, Activity);
            }
        }

        /// <summary>
        /// Copies the inputs into the model: the current phone first, then names, PIN, email and
        /// the primary address. The primary address is compared with the fields before it is
        /// overwritten, so the primary flag is cleared only by a real change.
        /// </summary>
        protected override void SetModel()
        {
            if (Model == null)
            {
                return;
            }

            SaveCurrentPhoneNumber();

            ProfileModel model = Model.Data;

            model.FirstName = _etFirstName.Text;
            model.LastName = _etLastName.Text;
            model.LockerPIN = _servicePin.Text;
            model.EmailAddress = _etEmail.Text;

            if (model.PrimaryAddress == null)
            {
                model.PrimaryAddress = new AddressModel();
            }
            // Address2 is not compared, so changing only the second address line keeps the primary
            // flag set. For example, changing the zip from 1010 to 1011 clears it.
            bool addressResult = true;
            addressResult = addressResult && model.PrimaryAddress.Address1 == _etAddressLine1.Text;
            addressResult = addressResult && model.PrimaryAddress.Zip == _etZipCode.Text;
            if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value != "USA")
            {
                addressResult = addressResult && model.PrimaryAddress.City == _etSuburb.Text;
                addressResult = addressResult && model.PrimaryAddress.State == _etCity.Text;
            }
            else
            {
                addressResult = addressResult && model.PrimaryAddress.City == _etCity.Text;
                addressResult = addressResult && model.PrimaryAddress.State == _etState.Text;
            }
            // &= means a flag that is already clear stays clear, even when the fields now match
            // again.
            _isPrimaryAddressValid &= addressResult;

            model.PrimaryAddress.Address1 = _etAddressLine1.Text;
            model.PrimaryAddress.Address2 = _etAddressLine2.Text;
            // The same locality mapping as RestoreFromModel: outside the USA _etSuburb holds City
            // and _etCity holds State.
            if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value != "USA")
            {
                model.PrimaryAddress.City = _etSuburb.Text;
                model.PrimaryAddress.State = _etCity.Text;
            }
            else
            {
                model.PrimaryAddress.City = _etCity.Text;
                model.PrimaryAddress.State = _etState.Text;
            }
            model.PrimaryAddress.Zip = _etZipCode.Text;
        }

        /// <summary>
        /// Hides the keyboard from whatever view has focus; with no focused view there is no window
        /// token to pass, so nothing is done.
        /// </summary>
        public void HideSoftKeyboard(Activity activity)
        {
            if (activity.CurrentFocus != null)
            {
                ((InputMethodManager)activity.GetSystemService(Context.InputMethodService)).HideSoftInputFromWindow(activity.CurrentFocus.WindowToken, 0);
            }
        }

        /// <summary>
        /// Reports true at the first field that differs from the model, ignoring case, so an edit
        /// that only changes letter case does not count here. It creates an empty primary address
        /// on the model when there is none, so it can change the model.
        /// </summary>
        private bool IsDataCached()
        {
            var model = Model.Data;
            if (String.Compare(model.FirstName, _etFirstName.Text, StringComparison.OrdinalIgnoreCase) != 0)
            {
                return true;
            }

            if (String.Compare(model.LastName, _etLastName.Text, StringComparison.OrdinalIgnoreCase) != 0)
            {
                return true;
            }

            if (String.Compare(model.LockerPIN, _servicePin.Text, StringComparison.OrdinalIgnoreCase) != 0)
            {
                return true;
            }

            if (String.Compare(model.EmailAddress, _etEmail.Text, StringComparison.OrdinalIgnoreCase) != 0)
            {
                return true;
            }

            if (model.PrimaryAddress == null)
            {
                model.PrimaryAddress = new AddressModel();
            }
            if (String.Compare(model.PrimaryAddress.Address1, _etAddressLine1.Text, StringComparison.OrdinalIgnoreCase) != 0)
            {
                return true;
            }
            if (String.Compare(model.PrimaryAddress.Address2, _etAddressLine2.Text, StringComparison.OrdinalIgnoreCase) != 0)
            {
                return true;
            }
            if (FragmentWithContextProperty.Settings.System.Locality.LocalityNameShort.Value != "USA")
            {
                if (String.Compare(model.PrimaryAddress.City, _etSuburb.Text, StringComparison.OrdinalIgnoreCase) != 0)
                {
                    return true;
                }

                if (String.Compare(model.PrimaryAddress.State, _etCity.Text, StringComparison.OrdinalIgnoreCase) != 0)
                {
                    return true;
                }
            }
            else
            {
                if (String.Compare(model.PrimaryAddress.City, _etCity.Text, StringComparison.OrdinalIgnoreCase) != 0)
                {
                    return true;
                }

                if (String.Compare(model.PrimaryAddress.State, _etState.Text, StringComparison.OrdinalIgnoreCase) != 0)
                {
                    return true;
                }
            }
            if (String.Compare(model.PrimaryAddress.Zip, _etZipCode.Text, StringComparison.OrdinalIgnoreCase) != 0)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// The "M" standard format gives the culture's month-and-day pattern, for example "June 15"
        /// in US English; the year is not shown.
        /// </summary>
        private void UpdateDateField()
        {
            if (Model.Data.Birthdate != null)
            {
                _tvDate.Text = Model.Data.Birthdate.Value.ToString("M");
            }
            else
            {
                _tvDate.Text = "";
            }
        }

        /// <summary>
        /// Maps the server's failed-route-assignment text to the enum by case-insensitive
        /// comparison with three fixed phrases; any other text, missing settings or an exception
        /// all give Unknown.
        /// </summary>
        private async Task<FailedRouteAssignmentMethod> GetFailedRouteAssignmentMethod()
        {
            try
            {
                // Missing settings fall back to empty signup settings, which match none of the
                // phrases and so give Unknown.
                var signupSettings = (await GetCustomerConnectSettings())?.Signup ?? new GetSettingsReturnObject_SignupSetting();

                if (string.Compare(signupSettings?.FailedAutomaticRouteAssignment, "use default route", true) == 0)
                {
                    return Core.Common.Enums.FailedRouteAssignmentMethod.UseDefaultRoute;
                } else if (string.Compare(signupSettings?.FailedAutomaticRouteAssignment, "set pending route status", true) == 0)
                {
                    return Core.Common.Enums.FailedRouteAssignmentMethod.SetPendingRoute;
                } else if (string.Compare(signupSettings?.FailedAutomaticRouteAssignment, "no route assignment", true) == 0)
                {
                    return Core.Common.Enums.FailedRouteAssignmentMethod.NoAssignment;
                }
                return Core.Common.Enums.FailedRouteAssignmentMethod.Unknown;
            }
            catch (Exception)
            {
                return Core.Common.Enums.FailedRouteAssignmentMethod.Unknown;
            }
        }

        /// <summary>
        /// The callback replaces a null response with an empty settings object; null is returned
        /// only if RequestWrapper never ran the body, and the caller guards against that case.
        /// </summary>
        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
        {
            GetSettingsReturnObject_CustomerConnectSettings settings = null;
            await RequestWrapper.ExecuteRequest(Activity,
                async helper =>
                {
                    await FragmentWithContextProperty.VELRENIAApp.Services.Customer.GetSettings(response => settings = response?.CustomerConnectSettings);
                    if (settings == null)
                    {
                        settings = new GetSettingsReturnObject_CustomerConnectSettings();
                    }
                });
            return settings;
        }
    }
}
