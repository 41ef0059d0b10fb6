/*
 * Runs the first sign-up step: it builds the form for name, phone, email, password, referral and
 * promo codes and birthday, copies it to and from the shared sign-up model, and validates it
 * locally and then with remote email and phone checks. OnCreateView looks up and styles the views
 * and wires the phone-mask handling, and OnViewCreated attaches the remaining click, edit and
 * date-picker handlers. Phone numbers are kept per phone type in model.UserInfo.Phones, and the
 * type label's text is the key that says which entry the phone field is showing. RestoreFromModel,
 * SetModel and SetPartialSignupData move data between the fields and the model, and
 * ValidateFragment returns the outcome as a SubmitResult.
 */
using Android.OS;
using Android.Text;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Dialogs;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.SignUp.Validators;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    /// <summary>
    /// Sign-up page fragment for the welcome step; it reads and writes the inherited model, so the
    /// phone helpers below assume model.UserInfo and its Phones list exist.
    /// </summary>
    public class SignUpPageWelcomeFragment : SignUpPageFragment
    {
        private TextViewBase _tvSignUpWelcomeTitle;
        private EditWithIcon _etFirstName;
        private EditWithIcon _etLastName;
        private AutoCompleteWithIcon _etPhoneNumber;
        private TextView _sPhoneType;
        private EditWithIcon _etEmail;
        private EditWithIcon _etPassword;
        private ImageView _ivShowPassword;
        private EditWithIcon _etReferralCode;
        private EditWithIcon _etPromoCode;
        private TextViewBase _tvDate;

        /// <summary>
        /// Holds the last validation toast so that a new one can cancel it first instead of
        /// stacking on top of it.
        /// </summary>
        private Toast _showErrors;
        /// <summary>
        /// The order of this list is the order in which tapping the type label cycles through phone
        /// types. Entries are matched by caption text, so their captions serve as lookup keys.
        /// </summary>
        private List<PhoneType> _phoneTypes;
        private readonly SignUpUserInfoModelValidator _validator = new SignUpUserInfoModelValidator();
        /// <summary>
        /// Shared by the text watcher, the mask drop-down selection, type switching and the
        /// phone-check error path; Mask is the active format and ForseMask is the one the user
        /// picked from the drop-down.
        /// </summary>
        private PhoneEditMaskDelegate phoneMaskDelegate;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // Captions come from settings because the type label shows them, and later lookups
            // compare the label text against Name. If two captions are equal, FindLastIndex
            // resolves to the later entry.
            _phoneTypes = new List<PhoneType>
            {
                new PhoneType(Core.Common.Enums.PhoneType.Mobile, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeMobileCaption.Value),
                new PhoneType(Core.Common.Enums.PhoneType.Home, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeHomeCaption.Value),
                new PhoneType(Core.Common.Enums.PhoneType.Business, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeBusinessCaption.Value),
                new PhoneType(Core.Common.Enums.PhoneType.Principal, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypePrincipalCaption.Value),
                new PhoneType(Core.Common.Enums.PhoneType.Other, FragmentWithContextProperty.Settings.Views.General.TypeLists.PhoneTypeOtherCaption.Value)
            };
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.content_create_account, container, false);
            _tvSignUpWelcomeTitle = view.FindViewById<SPOT.Mobile.Client.Android.UI.Widget.ViewBase.TextViewBase>(Resource.Id.tv_sign_up_welcome_title);
            ResourceHelpers.SetFrameworkLabelAttributes(_tvSignUpWelcomeTitle, FragmentWithContextProperty.Settings.Views.Login.WelcomeCaptionBold, FragmentWithContextProperty.Settings.Views.General.ViewTitleFont, FragmentWithContextProperty.Settings.Views.General.PrimaryColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tv_sign_up_welcome_sub_title), FragmentWithContextProperty.Settings.Views.Signup.ProvideInformationText, FragmentWithContextProperty.Settings.Views.General.MainSubtitleFont, FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            _etFirstName = view.FindViewById<EditWithIcon>(Resource.Id.tv_first_name);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etFirstName,
                FragmentWithContextProperty.Settings.Views.General.InputFields.NameInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.FirstNameInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            _etLastName = view.FindViewById<EditWithIcon>(Resource.Id.tv_last_name);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etLastName,
                FragmentWithContextProperty.Settings.Views.General.InputFields.NameInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.LastNameInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            _etPhoneNumber = view.FindViewById<AutoCompleteWithIcon>(Resource.Id.tv_sign_up_phone_number);
            ResourceHelpers.SetFrameworkAutoCompleteWithIconAttributes(_etPhoneNumber,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PhoneInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PhoneInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            // Every configured phone mask; the delegate below formats input against these, and the
            // drop-down offers a subset of them.
            var masks = FragmentWithContextProperty.Settings.System.Locality.PhoneMasks.Items.Select(m => m.Mask.Value).ToArray();

            phoneMaskDelegate = new PhoneEditMaskDelegate(masks);
            _etPhoneNumber.EditText.TextChanged += phoneMaskDelegate.Delegate;
            // Offers a drop-down of candidate masks while the user types. When the text length is
            // unchanged it returns at once, so re-setting identical text does not reopen the list.
            _etPhoneNumber.EditText.TextChanged += (s, a) =>
            {
                if (a.AfterCount == a.BeforeCount) return;
                var preferedMasks = MaskHelper.GetPreferredMasks(a.Text.ToString(), masks);
                // If the mask the user already picked is still a candidate for the current text,
                // the choice is kept and no list is shown.
                if (preferedMasks.Any(m => m == phoneMaskDelegate.ForseMask)) { _etPhoneNumber.Dismiss(); return;}

                // The forced mask no longer fits, so it is cleared. The list only appears when
                // more than one mask matches, because with one or none there is nothing to choose.
                phoneMaskDelegate.ForseMask = null;
                var itemList = preferedMasks.Select(m => new AutoCompleteItem { Text = m }).ToList();
                if (itemList.Count > 1) { _etPhoneNumber.ShowDropDown(itemList); return; }
                _etPhoneNumber.Dismiss();
            };

            // Stores the chosen mask on the phone entry for the type now shown, creating that
            // entry if none exists yet. This handler reads _sPhoneType, which is assigned further
            // down; that works because the handler only runs after OnCreateView has returned.
            _etPhoneNumber.SelectItem += (item) =>
                {
                    var curPhoneTypeIndex = _phoneTypes.FirstOrDefault(r => r.Name == _sPhoneType.Text);
                    var phone = model.UserInfo.Phones.FirstOrDefault(p => p.PhoneType == curPhoneTypeIndex.Key.ToString());

                    if (phone == null)
                    {
                        phone = new Core.UI.Profile.Models.PhoneModel { PhoneType = curPhoneTypeIndex.Key.ToString() };
                        model.UserInfo.Phones.Add(phone);
                    }

                    phone.PhoneMask = item.Text;
                    phoneMaskDelegate.ForseMask = item.Text;
                    phoneMaskDelegate.Mask = item.Text;
                    var currentMask = (TextView)_etPhoneNumber.EditText;
                    // Assigning the text back to itself fires the text-change listeners, so the
                    // mask delegate reformats the number with the new mask. The drop-down handler
                    // then returns early because the before and after lengths are equal.
                    currentMask.Text = currentMask.Text ?? "";
                };
            _etPhoneNumber.Init();

            _sPhoneType = view.FindViewById<TextView>(Resource.Id.tv_sign_up_phone_number_type);
            ResourceHelpers.SetFrameworkLabelAttributes(_sPhoneType, FragmentWithContextProperty.Settings.Views.General.EmptyString, FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonSmallFontBold, FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            _etEmail = view.FindViewById<EditWithIcon>(Resource.Id.tv_email);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etEmail,
                FragmentWithContextProperty.Settings.Views.General.InputFields.EmailInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.EmailInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);


            _etPassword = view.FindViewById<EditWithIcon>(Resource.Id.tv_password);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etPassword,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PasswordInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.Signup.PasswordSetupHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            // Makes the password field's own border transparent.
            _etPassword.FindViewById(Resource.Id.border).SetBackgroundColor(global::Android.Graphics.Color.Transparent);

            _ivShowPassword = view.FindViewById<ImageView>(Resource.Id.iv_show_password);
            ResourceHelpers.SetFrameworkImage(_ivShowPassword, FragmentWithContextProperty.Settings.Views.General.InputFields.PasswordInputHideIcon);


            _etReferralCode = view.FindViewById<EditWithIcon>(Resource.Id.tv_referral_code);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etReferralCode,
                FragmentWithContextProperty.Settings.Views.General.InputFields.ReferralCodeInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.ReferralCodeInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);

            _etPromoCode = view.FindViewById<EditWithIcon>(Resource.Id.tv_promo_code);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etPromoCode,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PromoCodeInputFieldIcon,
                FragmentWithContextProperty.Settings.Views.General.InputFields.PromoCodeInputFieldHint,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            // Hidden until the sign-up settings confirm that promo codes are allowed; the check is
            // posted so it runs after the view is attached.
            _etPromoCode.Visibility = ViewStates.Gone;
            _etPromoCode.Post(() =>
            {
                UpdatePromoCodeField();
            });

            // Names capitalise each word, and the codes capitalise every character, matching the
            // upper-casing applied when they are restored from the model.
            _etFirstName.EditText.InputType = InputTypes.ClassText | InputTypes.TextFlagCapWords;
            _etLastName.EditText.InputType = InputTypes.ClassText | InputTypes.TextFlagCapWords;
            _etReferralCode.EditText.InputType = InputTypes.ClassText | InputTypes.TextFlagCapCharacters;
            _etPromoCode.EditText.InputType = InputTypes.ClassText | InputTypes.TextFlagCapCharacters;

            _tvDate = view.FindViewById<TextViewBase>(Resource.Id.tv_date);
            ResourceHelpers.SetFrameworkLabelAttributes(_tvDate, "",
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont,
                FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _tvDate.SetHintTextColor(FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor.Color());
            _tvDate.Hint = FragmentWithContextProperty.Settings.Views.General.InputFields.BirthdayInputFieldHint;

            // The separator and the tappable cover over the date field are shown or hidden
            // together. While the cover is gone, the date picker cannot be opened.
            var showBirthday = !FragmentWithContextProperty.Settings.Views.Signup.HideBirthdayField.Value;
            var sepBirthday = view.FindViewById(Resource.Id.sepDate);
            var coverBirthday = view.FindViewById(Resource.Id.cover);
            sepBirthday.Visibility = showBirthday ? ViewStates.Visible : ViewStates.Gone;
            coverBirthday.Visibility = showBirthday ? ViewStates.Visible : ViewStates.Gone;
            return view;
        }

        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);

            // Each tap on the type label saves the current number and moves to the next phone
            // type.
            _sPhoneType.Click += (sender, args) =>
            {
                ShowNextPhoneType();
            };

            // Keeps the welcome title in step with the first name as it is typed.
            _etFirstName.EditText.AfterTextChanged += (sender, args) =>
            {
                SetSubTitle();
            };

            _etPassword.Touch += (sender, args) =>
            {
                var a = _etPassword.Text;
            };

            // On focus change the password field scrolls itself to its own top offset.
            _etPassword.FocusChange += (sender, args) =>
            {
                _etPassword.ScrollTo(0, _etPassword.Top);
            };

            // Toggles visibility: when the input type is exactly text plus password variation it
            // switches to plain text and shows the "show" icon; any other input type is switched
            // to masked with the "hide" icon.
            _ivShowPassword.Click += (sender, args) =>
            {
                if (_etPassword.EditText.InputType == (InputTypes.TextVariationPassword | InputTypes.ClassText))
                {
                    _etPassword.EditText.InputType = InputTypes.ClassText;
                    ResourceHelpers.SetFrameworkImage(_ivShowPassword, FragmentWithContextProperty.Settings.Views.General.InputFields.PasswordInputShowIcon);
                }
                else
                {
                    _etPassword.EditText.InputType = InputTypes.TextVariationPassword | InputTypes.ClassText;
                    ResourceHelpers.SetFrameworkImage(_ivShowPassword, FragmentWithContextProperty.Settings.Views.General.InputFields.PasswordInputHideIcon);
                }
            };

            // On Enter, Next or Done, a non-blank number that fits none of the configured masks
            // consumes the action, so the keyboard does not move on, and shows a short toast.
            // Every other case leaves the action unhandled so the default behaviour runs.
            _etPhoneNumber.EditText.EditorAction += (sender, args) =>
            {
                if ((args.Event != null && args.Event.KeyCode == Keycode.Enter) || args.ActionId == global::Android.Views.InputMethods.ImeAction.Next || args.ActionId == global::Android.Views.InputMethods.ImeAction.Done)
                {
                    var phone = new Core.UI.Profile.Models.PhoneModel { Number = _etPhoneNumber.Text };
                    if (!string.IsNullOrEmpty(phone.Number) && !string.IsNullOrWhiteSpace(phone.Number) && !Core.Common.Validation.PhoneValidation.DoesPhoneMatchAvailableMask(AndroidApp.Settings, phone))
                    {
                        args.Handled = true; _showErrors?.Cancel();
                        _showErrors = Toast.MakeText(Context, FragmentWithContextProperty.Settings.Views.General.ValidationErrors.PhoneInvalidError.Value, ToastLength.Short); _showErrors.Show();
                        return;
                    }
                }
                args.Handled = false;
            };

            // Opens the date picker at the stored birthday, or at default(DateTime) when none is
            // set, and writes the picked date back to the model before refreshing the label.
            view.FindViewById(Resource.Id.cover).Click += (sender, args) =>
            {
                DatepickerDialog.ShowDatePicker(Context, model.UserInfo.Birthdate ?? default(DateTime), (time) =>
                {
                    model.UserInfo.Birthdate = time;
                    UpdateDateField();
                });
            };
        }

        /// <summary>
        /// Fire-and-forget check: a null settings result falls back to an empty settings object,
        /// whose AllowPromoCode is not "1", so the field stays hidden. It stops if the fragment is
        /// no longer visible once the await returns.
        /// </summary>
        private async void UpdatePromoCodeField()
        {
            var settings = await LoadSettings() ?? new Core.Services.SPOTAPI.Models.GetSettingsReturnObject_SignupSetting();
            if (!IsVisible) return;

            // Only the exact string "1" enables the promo code field.
            if (settings.AllowPromoCode != "1")
            {
                _etPromoCode.Visibility = ViewStates.Gone;
            }
            else
            {
                _etPromoCode.Visibility = ViewStates.Visible;
            }
        }

        /// <summary>
        /// Builds the title from the WelcomeTitle template and the upper-cased first name. With a
        /// template such as "Welcome, {0}" and an empty name, the result "Welcome, " is trimmed to
        /// "Welcome," and then to "Welcome". With the name "ann" it reads "Welcome, ANN", and the
        /// ", ANN" part is made bold.
        /// </summary>
        private void SetSubTitle()
        {
            var name = _etFirstName.Text.ToUpper();

            var fieldTitle = FragmentWithContextProperty.Settings.Views.Signup.WelcomeTitle.Value;
            _tvSignUpWelcomeTitle.SetText(string.Format(fieldTitle, name).Trim().TrimEnd(','), TextView.BufferType.Normal);
            _tvSignUpWelcomeTitle.SetBoldPartText($", {name}");
        }

        /// <summary>
        /// Fills every field from model.UserInfo; missing strings become empty, and codes are
        /// upper-cased to match the field input types.
        /// </summary>
        protected override void RestoreFromModel()
        {
            var userInfoModel = model.UserInfo;
            _etEmail.Text = userInfoModel.Email.ValueOrEmpty();
            _etFirstName.Text = userInfoModel.FirstName.ValueOrEmpty();
            _etLastName.Text = userInfoModel.LastName.ValueOrEmpty();
            _etPassword.Text = userInfoModel.Password.ValueOrEmpty();
            _etReferralCode.Text = userInfoModel.ReferralCode.ValueOrEmpty().ToUpper();
            _etPromoCode.Text = userInfoModel.PromoCode.ValueOrEmpty().ToUpper();

            UpdateDateField();

            // Only the first stored phone is shown. If its type string does not parse to a known
            // phone type, the label stays blank; with no phones at all, the label defaults to
            // Mobile.
            var phoneModel = userInfoModel.Phones.FirstOrDefault();
            _etPhoneNumber.Text = phoneModel?.Number;
            _sPhoneType.Text = "";
            if (phoneModel != null)
            {
                var phoneType = GetPhoneType(phoneModel.PhoneType);
                if (phoneType != null)
                {
                    _sPhoneType.Text = phoneType.Name;
                }
            }
            else
            {
                var nextPhoneType = _phoneTypes.First(r => r.Key == Core.Common.Enums.PhoneType.Mobile);
                _sPhoneType.Text = nextPhoneType.Name;
            }
            // Runs last so that the title reflects the restored first name.
            SetSubTitle();
        }

        /// <summary>
        /// Turns the callback-based GetSettings call into an awaitable task that yields the Signup
        /// section, or null if any part of the path is null. The returned task completes only when
        /// the callback calls TrySetResult.
        /// </summary>
        private async Task<Core.Services.SPOTAPI.Models.GetSettingsReturnObject_SignupSetting> LoadSettings()
        {
            var task = new TaskCompletionSource<Core.Services.SPOTAPI.Models.GetSettingsReturnObject_SignupSetting>();
            await Code.RequestWrapper.ExecuteRequest(Activity, async helper => await FragmentWithContextProperty.VELRENIAApp.Services.Customer.GetSettings(settings => task.TrySetResult(settings?.CustomerConnectSettings?.Signup)));
            return await task.Task;
        }

        /// <summary>
        /// Replaces model.UserInfo with a new object built from the fields. Phones and Birthdate
        /// are carried over from the previous object, because they are edited through the phone
        /// helpers and the date picker rather than through these fields.
        /// </summary>
        protected override void SetModel()
        {
            var phoneNumbers = this.model.UserInfo.Phones;
            var model = new Core.UI.SignUp.Models.SignUpUserInfoModel
            {
                Email = _etEmail.Text,
                FirstName = _etFirstName.Text,
                LastName = _etLastName.Text,
                Password = _etPassword.Text,
                ConfirmPassword = _etPassword.Text,
                ReferralCode = _etReferralCode.Text,
                PromoCode = _etPromoCode.Text,
                Phones = phoneNumbers,
                Birthdate = this.model.UserInfo.Birthdate
            };

            this.model.UserInfo = model;
            // Runs after the swap, so the number currently shown is written into the carried-over
            // Phones list under the selected type.
            SaveCurrentPhoneNumber();
        }

        /// <summary>
        /// Copies the raw field texts into the sign-up attempt. MobilePhone takes whatever number
        /// is on screen, whichever type is selected, and the promo code is stored as AwardId.
        /// </summary>
        public override void SetPartialSignupData()
        {
            model.SignUpAttempt.EmailAddress = _etEmail.Text;
            model.SignUpAttempt.FirstName = _etFirstName.Text;
            model.SignUpAttempt.LastName = _etLastName.Text;
            model.SignUpAttempt.ReferralCode = _etReferralCode.Text;
            model.SignUpAttempt.AwardId = _etPromoCode.Text;
            model.SignUpAttempt.MobilePhone = _etPhoneNumber.Text;
        }

        /// <summary>
        /// Validates model.UserInfo as last saved, not the live fields. Only a valid model goes on
        /// to the remote email check, and then to the mobile-number check unless the first request
        /// reported offline. Each request also receives this method itself; its error callback
        /// replaces validateResult, and its last callback sets isOffline.
        /// </summary>
        public override async Task<SubmitResult> ValidateFragment()
        {
            var validateResult = _validator.Validate(AndroidApp.Settings, model.UserInfo);
            bool isOffline = false;
            if (validateResult.IsValid)
            {
                await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
                {
                    await _customerService.CheckEmail(model.UserInfo.Email);
                }, ValidateFragment,
                ex =>
                {
                    // The dialog offers a password reset for the entered email as the main action
                    // and a plain dismiss as the other.
                    DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                    {
                        Title = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                        Text = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.CheckEmailError,
                        ActiveButton = new DialogHelper.DialogHelperButtonArgs(FragmentWithContextProperty.Settings.Views.Login.ResetPasswordButtonCaption.Value, (sender, dialog) =>
                        {
                            dialog.Dismiss();
                            var intent = LoginResetPasswordActivity.CreateActivityWithEmail(Activity, model.UserInfo.Email);
                            StartActivity(intent);
                        }),
                        NegativeButton = new DialogHelper.DialogHelperButtonArgs(FragmentWithContextProperty.Settings.Views.Login.TryAgainButtonCaption.Value, (sender, dialog) =>
                        {
                            dialog.Dismiss();
                        })
                    }, Activity);

                    // Replaces the result with one built from a single empty-message error; this
                    // is the result the returned SubmitResult carries.
                    var validationErrors = new System.Collections.Generic.List<System.ComponentModel.DataAnnotations.ValidationResult>
                    {
                        new System.ComponentModel.DataAnnotations.ValidationResult(string.Empty)
                    };
                    validateResult = new ModelValidationResult(FragmentWithContextProperty.Settings, validationErrors);
                }, () =>
                {
                    isOffline = true;
                });

                if (!isOffline)
                {
                    // Looks for the entry whose type string is "Mobile", the same text that
                    // PhoneType.Mobile.ToString() stores; a blank or missing number skips the
                    // remote check.
                    var phoneNumber = model.UserInfo.Phones.FirstOrDefault(p => p.PhoneType == "Mobile")?.Number;

                    if (!string.IsNullOrEmpty(phoneNumber) && !string.IsNullOrWhiteSpace(phoneNumber))
                    {
                        await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
                       {
                           // With this setting on, the request still runs but makes no phone call,
                           // so this check cannot fail.
                           if (!FragmentWithContextProperty.Settings.Views.General.DisableMobilePhoneNumberValidation.Value)
                               await _customerService.CheckPhoneNumber(phoneNumber, Core.Common.Enums.PhoneValidationMode.Badge);

                       }, ValidateFragment,
                       ex =>
                       {
                           DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                           {
                               Title = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                               Text = FragmentWithContextProperty.Settings.Views.General.AlertsErrors.CheckMobilePhoneNumberError,
                               ActiveButton = new DialogHelper.DialogHelperButtonArgs(FragmentWithContextProperty.Settings.Views.General.Buttons.CloseButtonCaption.Value, (sender, dialog) =>
                               {
                                   dialog.Dismiss();

                               })
                           }, Activity);

                           // After the error dialog, the phone field switches to the Mobile type
                           // and shows its number and mask, so the user sees the number that was
                           // rejected.
                           var nextPhoneType = _phoneTypes.FirstOrDefault(p => p.Key == Core.Common.Enums.PhoneType.Mobile);
                           var phone = model.UserInfo.Phones.FirstOrDefault(p => p.PhoneType == nextPhoneType.Key.ToString());
                           phoneMaskDelegate.Mask = phone?.PhoneMask ?? MaskHelper.GetPreferredMasks(phone?.Number ?? string.Empty, phoneMaskDelegate.Masks).FirstOrDefault();
                           _etPhoneNumber.Text = phone?.Number;
                           _sPhoneType.Text = nextPhoneType.Name;

                           var validationErrors = new System.Collections.Generic.List<System.ComponentModel.DataAnnotations.ValidationResult>
                           {
                               new System.ComponentModel.DataAnnotations.ValidationResult(string.Empty)
                           };

                           validateResult = new ModelValidationResult(FragmentWithContextProperty.Settings, validationErrors);
                       }, () =>
                       {
                           isOffline = true;
                       });
                    }
                }
            }

            return new SubmitResult(validateResult, isOffline);
        }

        /// <summary>
        /// Moves to the next type, wrapping around at the end. For example, with Home showing
        /// (index 1) it goes to Business (index 2); from Other (index 4) the next index is 5, which
        /// is not below Count, so it wraps to 0 (Mobile). An unmatched label gives -1 + 1 = 0,
        /// which is also Mobile.
        /// </summary>
        private void ShowNextPhoneType()
        {
            var curPhoneType = _phoneTypes.FindLastIndex(r => r.Name == _sPhoneType.Text) + 1;
            if (curPhoneType >= _phoneTypes.Count) { curPhoneType = 0; }
            // The current number must be saved before the field is overwritten below, or switching
            // type would discard it.
            SaveCurrentPhoneNumber();
            var nextPhoneType = _phoneTypes[curPhoneType];
            var phone = model.UserInfo.Phones.FirstOrDefault(r => r.PhoneType == nextPhoneType.Key.ToString());
            // Uses the mask stored for the next type; if there is none, it falls back to the first
            // preferred mask for that type's number, or for an empty string when there is no
            // entry.
            phoneMaskDelegate.Mask = phone?.PhoneMask ?? MaskHelper.GetPreferredMasks(phone?.Number ?? string.Empty, phoneMaskDelegate.Masks).FirstOrDefault();
            _etPhoneNumber.Text = phone?.Number;
            _sPhoneType.Text = nextPhoneType.Name;
        }

        /// <summary>
        /// Writes the number shown into the Phones entry for the type the label names, creating the
        /// entry when missing. It does nothing if the label matches no known caption.
        /// </summary>
        private void SaveCurrentPhoneNumber()
        {
            var curPhoneTypeIndex = _phoneTypes.FindLastIndex(r => r.Name == _sPhoneType.Text);
            if (curPhoneTypeIndex == -1) { return; }
            var currentPhoneType = _phoneTypes[curPhoneTypeIndex];
            var signUpModel = model.UserInfo;
            var phone = signUpModel.Phones.FirstOrDefault(r => r.PhoneType == currentPhoneType.Key.ToString());
            if (phone == null)
            {
                phone = new Core.UI.Profile.Models.PhoneModel { PhoneType = currentPhoneType.Key.ToString() };
                signUpModel.Phones.Add(phone);
            }

            // A blank field removes that type's entry, so Phones keeps only types that have a
            // number; the assignments that follow only touch the removed object.
            if (string.IsNullOrWhiteSpace(_etPhoneNumber.Text))
                signUpModel.Phones.Remove(phone);

            phone.Number = _etPhoneNumber.Text;
            phone.PhoneMask = phoneMaskDelegate.Mask;
        }

        /// <summary>
        /// Parses the stored type string case-insensitively into the enum and returns the matching
        /// list entry, or null when the text is not a known type.
        /// </summary>
        private PhoneType GetPhoneType(string phoneTypeName)
        {
            if (Enum.TryParse(phoneTypeName, true, out Core.Common.Enums.PhoneType phoneTypeKey))
            {
                return _phoneTypes.FirstOrDefault(r => r.Key == phoneTypeKey);
            }
            return null;
        }

        private void UpdateDateField()
        {
            if (model.UserInfo.Birthdate.HasValue)
            {
                // The "M" format gives the culture's month-day pattern, such as "March 5" in
                // en-US, so the year is not shown.
                _tvDate.Text = model.UserInfo.Birthdate.Value.ToString("M");
            }
            else
            {
                _tvDate.Text = "";
            }
        }
    }
}
