/*
 * Runs a multi-page sign-up wizard in which a page index picks which fragment fills the content
 * frame. The Next button asks the current fragment to validate before moving forward, and back
 * navigation moves the index down. Wizard data is stored through SignUpSharedPreference. After
 * every Next press and every back step, the current fragment's model is sent to the server as a
 * partial sign-up attempt. On the confirm page, Save applies the terms rules and may first show a
 * terms dialog. SignUp then tokenizes the card when tokens are enabled, registers the customer,
 * links a route stop if needed, and ends with a completion dialog that logs the user in.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Android.UI.TermsOfUse;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.Clearent;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using PhoneType = SPOT.Mobile.Client.Core.Common.Enums.PhoneType;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    /// <summary>
    /// Portrait only, and AdjustPan makes the soft keyboard pan the window instead of resizing the
    /// layout.
    /// </summary>
    [Activity(Theme = "@style/MyThemeNoTitle", WindowSoftInputMode = SoftInput.AdjustPan, ScreenOrientation = ScreenOrientation.Portrait, Label = "SignUpActivity")]
    public class SignUpActivity : BaseAppCompatActivity
    {
        /// <summary>
        /// Page indexes that position moves through, and OpenFragment maps each one to a fragment.
        /// SelectStorePage is only visited when the chosen service type is MobilizeStore.
        /// </summary>
        private const int WelcomePage = 0;
        private const int SelectServicePage = 1;
        private const int SelectStorePage = 2;
        private const int AddressPage = 3;
        private const int ConfirmPage = 4;
     
        /// <summary>
        /// Keeps the last error toast so a later validation failure can cancel it before showing a
        /// new one.
        /// </summary>
        private Toast _showErrors;
        /// <summary>
        /// Request code given to the terms dialog and checked again in OnActivityResult.
        /// </summary>
        private int AgreeCode { get; set; } = 1000;
        private string AgreeTag { get; set; } = "AgreeTag";

        private CustomerService _customerService;
        private Button btnNext;
        /// <summary>
        /// Set in OnCreate from the sign-up settings. Save reads it to decide whether the user must
        /// explicitly agree before registering.
        /// </summary>
        public TermsRequirementType TermsRequirement { get; set; }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            Title = Settings.Views.Signup.ViewTitle.Value;

            Window.SetSoftInputMode(SoftInput.StateHidden|
                SoftInput.AdjustPan);

            SetContentView(Resource.Layout.activity_signup);

            SetActionBar();

            if (Settings.Views.Signup.BackgroundImage.Bitmap() == null)
            {
                Settings.Views.General.BackgroundImage.Bitmap();
            }
            var layout = FindViewById<LinearLayout>(Resource.Id.layoutMain);
            ResourceHelpers.SetFrameworkImage(layout, Settings.Views.General.BackgroundImage);

            var setgs = Settings.Views.Signup;
            var general = Settings.Views.General;

            // The Next button is shared by every page, and OpenFragment changes its caption and
            // visibility for each one.
            btnNext = FindViewById<Button>(Resource.Id.signup_next);
            ResourceHelpers.SetFrameworkButtonAttributes(btnNext, general.Buttons.NextButtonCaption, general.ButtonAppearance.ButtonFontBold, general.ButtonAppearance.PrimaryButtonForeColor, general.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, general.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, general.ButtonAppearance.CornerRadiusFactor, false);

            btnNext.Click += (sender, args) => OnNextClick();

            // Must be assigned before LoadSettings runs, because LoadSettings calls GetStates on
            // it.
            _customerService = VELRENIAApp.Services.Customer;

            // position is still 0 here, so the welcome page opens with no custom animation because
            // openAnimation is null.
            OpenFragment();

            // This call is not awaited, so OnCreate goes on while states and settings load in the
            // background.
            LoadSettings();

            // The requirement stays Disable unless a terms link or body is configured. For
            // example, "acknowledge" with an empty link and body still gives Disable. ToUpper
            // makes the match case-insensitive, so "visible" maps to Visable.
            var termsRequired = string.Empty;
            if (Settings.Views.Signup.TermsAndConditionsContentLink.Value?.Length > 0 ||
                Settings.Views.Signup.TermsAndConditionsContentBody.Value?.Length > 0)
            {
                termsRequired = Settings.Views.Signup.TermsAndConditionsRequirement.Value.ToUpper();
            }

            switch (termsRequired)
            {
                case "VISIBLE":
                    TermsRequirement = TermsRequirementType.Visable;
                    break;
                case "ACKNOWLEDGE":
                    TermsRequirement = TermsRequirementType.Agree;
                    break;
                default:
                    TermsRequirement = TermsRequirementType.Disable;
                    break;
            }
        }

        /// <summary>
        /// position is the current page index, and currentFragment is the page shown for it.
        /// </summary>
        private int position = 0;
        private SignUpPageFragment currentFragment;

        /// <summary>
        /// Async void click handler. Submit validates the current page. The partial data is sent
        /// whatever the result state is, so invalid input is also reported. States other than Valid
        /// and Invalid do nothing further.
        /// </summary>
        public async void OnNextClick()
        {
            var result = await currentFragment.Submit();
            SendPartialSignupData();

            if (result.State == SubmitResultState.Valid)
            {
                // On the confirm page a valid submit saves the sign-up instead of moving to
                // another page.
                if (position == ConfirmPage)
                {
                    await Save();
                }
                else
                {
                    // After SelectService (1), the service type stored in the shared preference
                    // picks the next page. MobilizeStore goes to SelectStore (2), and any other
                    // type jumps by 2 to Address (3).
                    if (currentFragment.GetType() == typeof(SignUpPageSelectServiceFragment))
                    {
                        var sharedPreference = new SignUpSharedPreference(this);
                        if (sharedPreference.GetModel().ServiceSelector.CleaningServiceType != CleaningServiceType.MobilizeStore)
                        {
                            position = position + 2;
                        }
                        else
                        {
                            position++;
                        }                       
                    }
                    else
                    {
                        // Every other page moves by one: Welcome to SelectService, SelectStore to
                        // Address, and Address to Confirm.
                        position =position+ 1;
                    }
                    // true selects the forward slide animations.
                    OpenFragment(true);
                }
            }
            else if (result.State == SubmitResultState.Invalid)
            {
                _showErrors?.Cancel();
                // Non-blank messages are joined one per line. If all are blank, no toast is shown,
                // but the earlier toast has already been cancelled.
                var errors = result.ValidateResult.Results.Where(r => !string.IsNullOrWhiteSpace(r.ErrorMessage))
                    .Select(r => r.ErrorMessage).ToList();
                var errorsString = string.Join(System.Environment.NewLine, errors);
                if (!string.IsNullOrWhiteSpace(errorsString))
                {
                    _showErrors = Toast.MakeText(this, errorsString, ToastLength.Short);
                    _showErrors.Show();
                }
            }
        }

        /// <summary>
        /// Permission results go to the page that is showing. The null check covers the moment when
        /// no fragment exists yet.
        /// </summary>
        public override void OnRequestPermissionsResult(int requestCode, string[] permissions,
            [GeneratedEnum] Permission[] grantResults)
        {
            currentFragment?.OnRequestPermissionsResult(requestCode, permissions, grantResults);
        }

        private void OpenFragment(bool? openAnimation = null)
        {
            // A position outside 0 to 4 leaves this null, so the frame is not replaced and the
            // button is not changed.
            currentFragment = null;
            switch (position)
            {
                case WelcomePage:
                    // Each page logs a signup_event tagged with that page's name when it opens.
                    VELRENIAApp.EventLogger.NotifyEvent("signup_event", new Tuple<string, string>("value", "SIGNUP_Welcome"));
                    currentFragment = new SignUpPageWelcomeFragment();
                    break;
                case SelectServicePage:
                    VELRENIAApp.EventLogger.NotifyEvent("signup_event", new Tuple<string, string>("value", "SIGNUP_SelectService"));
                    currentFragment = new SignUpPageSelectServiceFragment();
                    break;
                case SelectStorePage:
                    VELRENIAApp.EventLogger.NotifyEvent("signup_event", new Tuple<string, string>("value", "SIGNUP_SelectStore"));
                    currentFragment = new SignUpPageSelectStoreFragment();
                    break;
                case AddressPage:
                    VELRENIAApp.EventLogger.NotifyEvent("signup_event", new Tuple<string, string>("value", "SIGNUP_AlmostDone"));
                    currentFragment = new SignUpPageServiceAlmostDoneFragment();
                    break;           
                case ConfirmPage:
                    VELRENIAApp.EventLogger.NotifyEvent("signup_event", new Tuple<string, string>("value", "SIGNUP_Confirm"));
                    currentFragment = new SignUpPageConfirmFragment();
                    break;
            }

            if (currentFragment != null)
            {
                // The terms container is only shown on the confirm page.
                FindViewById<LinearLayout>(Resource.Id.termsContainer).Visibility = position == ConfirmPage
                    ? ViewStates.Visible
                    : ViewStates.Gone;

                // The caption reads Save on the confirm page and Next everywhere else.
                btnNext.SetText(position == ConfirmPage ? Settings.Views.General.Buttons.SaveButtonCaption.Value : Settings.Views.General.Buttons.NextButtonCaption.Value, TextView.BufferType.Normal);

                // The button is hidden and comes back 300 ms later. On SelectStore (2) and Address
                // (3) this method leaves it hidden.
                btnNext.Visibility = ViewStates.Gone;

                if (position != 3 && position != 2)
                {
                    btnNext.PostDelayed(() =>
                    {
                        btnNext.Visibility = ViewStates.Visible;

                        // position is read when the delayed callback runs, so the terms container
                        // is shown again only if the wizard is still on the confirm page.
                        if (position == ConfirmPage)
                            FindViewById<LinearLayout>(Resource.Id.termsContainer).Visibility = ViewStates.Visible;
                    }, 300);
                }

                var transaction = FragmentManager.BeginTransaction();

                // null means no custom animation, used for the first page. true means a forward
                // transition and false a backward one.
                if (openAnimation.HasValue)
                {
                    if (openAnimation.Value)
                    {
                        transaction.SetCustomAnimations(Resource.Animation.current_out_next_in, Resource.Animation.next_out_current_in);
                    }
                    else
                    {
                        transaction.SetCustomAnimations(Resource.Animation.current_out_prev_in, Resource.Animation.prev_out_current_in);
                    }
                }
                // Replace swaps out whatever page the content frame held before.
                transaction.Replace(Resource.Id.frameContent, currentFragment).Commit();
            }
        }

        /// <summary>
        /// Fetches the allowed states and the customer settings in parallel inside the retriable
        /// wrapper, which gets LoadSettings itself as its retry action. A connection failure shows
        /// a dialog whose Retry button calls LoadSettings again. API and other errors only show a
        /// Close button.
        /// </summary>
        private async Task LoadSettings()
        {
            await RequestWrapper.ExecuteRetriableRequest(this,
                async helper =>
                {
                    try
                    {
                        var statesTask = _customerService.GetStates(states =>
                        {
                            // AllowedStates is static, so this list limits every
                            // StateNameValidator that checks a state name.
                            StateNameValidator.AllowedStates = states.ToArray();
                        }, CachePolicy.CacheAndRetrieveNetwork);

                        var customerTask = VELRENIAApp.Services.Customer.GetSettings();

                        // Await tasks
                        await Task.WhenAll(statesTask, customerTask);
                    }
                    catch (SPOTAPINetworkConnectException)
                    {
                        var title = Settings.Views.General.AlertsErrors.NetworkConnectError.Value;
                        // The connection error text is used as a format string, with the menu
                        // caption as its argument.
                        var message = string.Format(Settings.Views.General.AlertsErrors.NetworkConnectError.Value, Settings.Views.Menu.MenuCaption.Value);

                        var builder = new AlertDialog.Builder(this);
                        builder.SetTitle(title);
                        builder.SetMessage(message);
                        builder.SetPositiveButton(Settings.Views.General.Buttons.RetryButtonCaption.Value, async (sender, args) => { await LoadSettings(); });
                        builder.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption.Value, (sender, args) => { });
                        builder.Show();
                    }
                    catch (SPOTAPIException e)
                    {
                        var title = Settings.Views.General.AlertsErrors.NetworkConnectError.Value;
                        // Trim removes the trailing blank lines when MessageDetails is null.
                        var message = (e.Message + "\n\n" + (e.MessageDetails ?? string.Empty)).Trim();
                        var builder = new AlertDialog.Builder(this);
                        builder.SetTitle(title);
                        builder.SetMessage(message);
                        builder.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption.Value, (sender, args) => { });
                        builder.Show();
                    }
                    catch (Exception e)
                    {
                        var title = Settings.Views.General.AlertsErrors.NetworkConnectError.Value;
                        var message = e.Message;
                        var builder = new AlertDialog.Builder(this);
                        builder.SetTitle(title);
                        builder.SetMessage(message);
                        builder.SetNegativeButton(Settings.Views.General.Buttons.CloseButtonCaption.Value, (sender, args) => { });
                        builder.Show();
                    }
                }, LoadSettings);
        }

        /// <summary>
        /// Loads the stored model. When agreement is required and terms are not yet accepted, it
        /// shows the terms dialog and returns, and sign-up continues from the dialog's Agree
        /// callback. Otherwise the bypass flag is set and AcceptTerms is cleared. Any exception
        /// from SignUp is shown as an alert.
        /// </summary>
        private async Task Save()
        {
            var sharedPreference = new SignUpSharedPreference(this);
            var model = sharedPreference.GetModel();

            if (TermsRequirement == TermsRequirementType.Agree)
            {
                model.AcceptTermsBypass = false;
                if (!model.AcceptTerms)
                {
                    ShowAgreeTerms(model, async () =>
                    {
                        // The requirement is checked again when the user agrees, before the terms
                        // are marked as accepted.
                        if (TermsRequirement == TermsRequirementType.Agree)
                        {
                            model.AcceptTerms = true;
                        }

                        try
                        {
                            await SignUp(model);
                        }
                        catch (Exception e)
                        {
                            DialogHelper.ShowAlertDialog(e.Message, this);
                        }
                    });
                    // Returns so that SignUp runs only from the dialog callback and not a second
                    // time here.
                    return;
                }
            }
            else
            {
                model.AcceptTermsBypass = true;
                model.AcceptTerms = false;
            }

            try
            {
                await SignUp(model);
            }
            catch (Exception e)
            {
                DialogHelper.ShowAlertDialog(e.Message, this);
            }
        }

        private async Task SignUp(SignUpModel signUpModel)
        {
            // The retry action reruns SignUp with the same model object, so a card token set on an
            // earlier attempt is still there.
            await RequestWrapper.ExecuteRetriableRequest(this, async helper =>
            {
                VELRENIAApp.EventLogger.NotifyEvent("signup_event", new Tuple<string, string>("value", "SIGNUP_Standart"));

                if (await IsCreditCardTokensEnabled())
                {
                    try
                    {
                        // Tokenization is skipped when the model already holds a token, for
                        // example on a retry after a token was obtained.
                        if (string.IsNullOrEmpty(signUpModel.BillingInfo.CardToken))
                        {
                            var processorName = await GetCreditCardProcessorName();
                            var args = new CreditCardTokenArgs
                                           {
                                               CardNumber = signUpModel.BillingInfo.CardNumber,
                                               ExpiryMonth = CreditCardModel.GetExpiryMonth(signUpModel.BillingInfo.CardExpiration),
                                               ExpiryYear = CreditCardModel.GetExpiryYear(signUpModel.BillingInfo.CardExpiration),
                                           };

                            // If the callback gets a null token, CardToken stays empty and
                            // registration still goes on.
                            await VELRENIAApp.Services.CreditCard.GetToken(processorName, args, token =>
                            {
                                if (token != null)
                                {
                                    signUpModel.BillingInfo.CardToken = token.TokenId;
                                }
                            });
                        }
                    }
                    catch (ClearentAPIException e)
                    {
                        // A Clearent failure shows an alert and returns from the lambda, so the
                        // customer is never registered.
                        DialogHelper.ShowAlertDialog(
                            (Settings.System.CreditCard.ClearentAPIErrorText.Value + "\n\n" + (e.Message ?? string.Empty)).Trim(), this);
                        return;
                    }
                }

                await _customerService.SignUp(signUpModel);

                // A route stop is only linked for Route service with a non-empty RouteStopID. The
                // login supplies the customer ID and name that the stop record needs.
                if (signUpModel.RouteStopID != Guid.Empty && signUpModel.ServiceSelector.CleaningServiceType == CleaningServiceType.Route)
                {
                    var session = await _customerService.Login(signUpModel.UserInfo.Email, signUpModel.UserInfo.Password);
                    ServicePlanStopMultiCustomer spsMultiCustomer = new ServicePlanStopMultiCustomer()
                    {
                        Ordinal = 1,
                        ID = Guid.Empty,
                        ServicePlanStopID = signUpModel.RouteStopID,
                        CustomerID = Guid.Parse(session.CustomerID),
                        CustomerName = session.CustomerName,
                        CustomerPhone = signUpModel.UserInfo.Phones.FirstOrDefault(p => p.PhoneType == PhoneType.Cell.ToString())?.ToString() ??
                        signUpModel.UserInfo.Phones.FirstOrDefault()?.ToString(),
                        CustomerEmailAddress = signUpModel.UserInfo.Email,
                        CustomerAddress2 = signUpModel.BillingInfo?.DeliveryAddress?.Address2,
                        Instructions = signUpModel.BillingInfo.Notes,
                        EnableVisitReminder = true,
                        ServiceWindowOverrides = new List<ServiceWindowOverride>(),
                        VisitUsageTypes = new List<VisitTypeWithUsageTypes>{ 
                            new VisitTypeWithUsageTypes{
                                // When RouteService is not None, pickup uses "On-Demand" and
                                // delivery uses the two on-demand usage types. When it is None,
                                // both visit types use "Static".
                                VisitType = "Pickup", 
                                UsageTypes = signUpModel.BillingInfo.RouteService != RouteServiceType.None ? new List<UsageType>{ new UsageType{ Name = "On-Demand" } } : new List<UsageType>{ new UsageType { Name = "Static" }  }
                            }, 
                            new VisitTypeWithUsageTypes{ 
                                VisitType = "Delivery", 
                                UsageTypes = signUpModel.BillingInfo.RouteService != RouteServiceType.None ? new List<UsageType>{
                                    new UsageType{ Name = "On-Demand (Ready Order)" },
                                    new UsageType{ Name = "On-Demand (Requested Visit)" }
                                } : new List<UsageType>{ new UsageType { Name = "Static" }  }
                            }
                        },
                        TransferInvoices = 2
                    };

                    await _customerService.SaveServicePlanCustomer(spsMultiCustomer);
                }

                // The progress overlay is hidden before the completion dialog so it does not cover
                // it.
                helper.HideProgressBarHolder();
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = Settings.Views.Signup.CompleteTitle.Value,
                    Text = Settings.Views.Signup.CompleteText.Value,
                    ActiveButton =
                    new DialogHelper.DialogHelperButtonArgs(null, async (o, dialog) =>
                    {
                        // The stored wizard data is cleared before login, so the finished sign-up
                        // does not reappear in a later run of the wizard.
                        var sp = new SignUpSharedPreference(this);
                        sp.Clear();
                        dialog.Dismiss();
                        VELRENIAApp.EventLogger.NotifyLogin(AndroidApp.VELRENIAApp.Services.Customer, "LOGIN_SIGNUP");
                        await Login(signUpModel.UserInfo.Email, signUpModel.UserInfo.Password, false);    
                    })
                }, this);
            },
            () => SignUp(signUpModel));
        }

        /// <summary>
        /// Tokens are enabled if the server's EnableTokens is the string "1" or the local
        /// TokenizationEnabled setting is true. Either one is enough.
        /// </summary>
        private async Task<bool> IsCreditCardTokensEnabled()
        {
            var customerConnectSettings = await GetCustomerConnectSettings();
            return customerConnectSettings?.CreditCards?.EnableTokens == "1" || Settings.System.CreditCard.TokenizationEnabled.Value;
        }

        /// <summary>
        /// NetworkOnly skips the cache. The method returns null if the response or its
        /// CustomerConnectSettings is null, or if the callback never runs.
        /// </summary>
        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
        {
            GetSettingsReturnObject_CustomerConnectSettings settings = null;

            await RequestWrapper.ExecuteRequest(
                this,
                async helper =>
                {
                    var customerService = VELRENIAApp.Services.Customer;
                    await customerService.GetSettings(response => settings = response?.CustomerConnectSettings, CachePolicy.NetworkOnly);
                });

            return settings;
        }

        private async Task<string> GetCreditCardProcessorName()
        {
            var creditCardSettings = await GetCreditCardSettings();
            return creditCardSettings?.ProcessorName;
        }

        /// <summary>
        /// Uses the same network-only pattern as GetCustomerConnectSettings. The result stays null
        /// unless the callback assigns a response.
        /// </summary>
        private async Task<GetCreditCardSettingsReturnObject> GetCreditCardSettings()
        {
            GetCreditCardSettingsReturnObject creditCardSettings = null;

            await RequestWrapper.ExecuteRequest(
                this,
                async helper =>
                {
                    var customerService = VELRENIAApp.Services.Customer;
                    await customerService.GetCreditCardSettings(response => creditCardSettings = response, CachePolicy.NetworkOnly);
                });

            return creditCardSettings;
        }

        /// <summary>
        /// access runs each time the dialog raises Agree. signUpModel is not used in this method.
        /// </summary>
        private void ShowAgreeTerms(SignUpModel signUpModel, Action access)
        {
            var fragment = TermsOfUseDialogFragment.NewInstance(TermsOfUseType.SignUp, TermsRequirement, AgreeCode);
            fragment.Agree += (sender, args) =>
            {
                access();
            };
            fragment.Show(FragmentManager, AgreeTag);
        }

        /// <summary>
        /// Saves the current page and sends it as a partial attempt before the default back
        /// handling finishes the activity.
        /// </summary>
        public override void OnBackPressed()
        {
            currentFragment.SetPartialSignupData();
            currentFragment.SaveModel();
            SendPartialSignupData();
            base.OnBackPressed();
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            GoBack();
        }

        /// <summary>
        /// The Back key goes through GoBack and returns false. All other keys get the default
        /// handling.
        /// </summary>
        public override bool OnKeyDown(Keycode keyCode, KeyEvent e)
        {
            if (keyCode == Keycode.Back)
            {
                GoBack();
                return false;
            }
            else
            {
                return base.OnKeyDown(keyCode, e);
            }
        }

        /// <summary>
        /// Saves the page and sends partial data, then finishes the activity on the welcome page.
        /// From Address, a non-MobilizeStore service goes back 2 to SelectService, which matches
        /// the skip made in OnNextClick. Every other page goes back one.
        /// </summary>
        private void GoBack()
        {
            currentFragment.SetPartialSignupData();
            currentFragment.SaveModel();
            SendPartialSignupData();

            if (position == WelcomePage)
            {
                Finish();
            }
            else
            {
                if (currentFragment.GetType() == typeof(SignUpPageServiceAlmostDoneFragment))
                {
                    var sharedPreference = new SignUpSharedPreference(this);
                    if (sharedPreference.GetModel().ServiceSelector.CleaningServiceType != CleaningServiceType.MobilizeStore)
                    {
                        position = position - 2;
                    }
                    else
                    {
                        position--;
                    }
                }
                else
                {
                    position--;
                }

                OpenFragment(false);
            }
        }

        /// <summary>
        /// Fire-and-forget async void. The empty exception handler discards failures, so a failed
        /// upload of the attempt never interrupts the wizard. The result callback is ignored as
        /// well.
        /// </summary>
        private async void SendPartialSignupData()
        {
            await RequestWrapper.ExecuteRequest(
                this,
                async helper =>
                {
                    // currentFragment is read when the lambda runs, so the model comes from
                    // whatever page is showing at that moment.
                    await VELRENIAApp.Services.Customer.SaveSignUpAttempt(currentFragment.GetSignupModel(), result => { });
                },
                new RequestWrapper.ExceptionHandler(exception => { }));
        }

        protected override async void OnActivityResult(int requestCode, Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);

            // Only results carrying the terms request code are handled here. Other codes only
            // reach the base implementation.
            if (requestCode == AgreeCode)
            {
                if (requestCode == (int)Result.Ok)
                {
                    await Save();
                }
            }
        }
    }
}
