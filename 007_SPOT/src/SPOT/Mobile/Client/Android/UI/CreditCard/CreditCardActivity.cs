/*
 * Hosts a credit card editing fragment and moves its card list in and out in one of two modes,
 * chosen by intent extras. With the independent-processing flag, cards are loaded through the
 * customer service when the screen opens and saved back through it when the user goes back.
 * Without it, the caller passes the cards as JSON in the intent and gets the edited list back as
 * JSON in the result intent. A separate with-saving flag shows a save button that writes the cards
 * into the customer profile, and makes going back finish without returning any data.
 */
using System;
using System.Linq;
using System.Threading.Tasks;

using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.Clearent;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using SPOT.Mobile.Client.Android.Code.Extension;

namespace SPOT.Mobile.Client.Android.UI.CreditCard
{
    [Activity(Label = "CreditCardActivity")]
    public class CreditCardActivity : BaseAppCompatActivity
    {
        public static readonly string CreditCardsArgs = "CreditCardsArgs";
        public static readonly string WithSavingArgs = "WithSavingArgs";

        public static readonly string ProcessDataIndependentlyArgs = "ProcessDataIndependentlyArgs";

        private CreditCardFragment _creditCard;
        private bool _isProcessDataIndependently;
        private CustomerService _customerService;

        protected override async void OnCreate(Bundle savedInstanceState)
        {
            Title = BaseAppCompatActivity.Settings.Views.Profile
                .AddRemoveCreditCardViewTitle.Value;
            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.credit_card_activity);
            SetActionBar();
            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.rootLayout), Settings.Views.General.BackgroundImage);


            _customerService = VELRENIAApp.Services.Customer;
       
            // The fragment is declared in the layout, so it can only be looked up after
            // SetContentView has inflated it.
            _creditCard = (CreditCardFragment)this.FragmentManager.FindFragmentById(Resource.Id.creditCard);

            _isProcessDataIndependently = GetProcessDataIndependentlyFromIntent(Intent);

            if (_isProcessDataIndependently)
            {
                // OnCreate is async void, so the fragment is filled only after the request
                // completes. The with-saving check below runs after that await.
                await RequestWrapper.ExecuteRequest(this, LoadCreditCard);               
            }
            else
            {
                var creditCards = GetCreditCardFromIntent(Intent);
                _creditCard.SetModel(creditCards);
            }

            // Only the with-saving mode shows a right-hand button, which BtnRightOnClick handles.
            if (Intent.GetBooleanExtra(CreditCardActivity.WithSavingArgs, false))
            {
                SetRightButtonBackground(BaseAppCompatActivity.Settings.Views.Profile.ProfileSaveCaption.Value);
            }
        }

        protected override async void BtnRightOnClick(object sender, EventArgs eventArgs)
        {
            await RequestWrapper.ExecuteRequest(
                this,
                async (helper) =>
                {
                    var service = VELRENIAApp.Services.Customer;
                    ProfileModel profile = null;

                    // The profile is taken from the callback. If the callback never runs, profile
                    // stays null and the method returns without saving.
                    await service.GetProfile(
                        (customer, preferenses) =>
                        {
                            profile = customer;
                        },
                        CachePolicy.Actual);

                    if (profile == null)
                    {
                        return;
                    }

                    // The fetched profile's card list is replaced with the fragment's current
                    // list, so cards removed in the fragment are gone from the saved profile.
                    profile.CreditCards = _creditCard.GetModel();

                    var tokenizator = new CreditCardTokenizator();
                    try
                    {
                        // Cards are tokenized before the profile is saved. A ClearentAPIException
                        // from this step or any later step in the try block shows an alert and
                        // leaves the screen open.
                        await tokenizator.ProcessCards(profile.CreditCards);
                        await service.SaveProfile(profile);

                        // The reload bypasses the cache. The activity finishes only inside its
                        // callback.
                        await service.GetProfile(
                            (customer, preferenses) =>
                            {
                                Finish();
                            },
                            CachePolicy.ReloadIgnoringCacheData);

                        SharedHelper.IsCustomerProfileWasChanged(this, true);
                    }
                    catch (ClearentAPIException ex)
                    {
                        DialogHelper.ShowAlertDialog(
                            (Settings.System.CreditCard.ClearentAPIErrorText.Value + "\n\n" + (ex.Message ?? string.Empty)).Trim(), this);

                        return;
                    }
                });
        }

        /// <summary>
        /// Used as the request body in independent mode. It fills the fragment with the cards
        /// returned by the service.
        /// </summary>
        private Task LoadCreditCard(ProgressHolderHelper helper)
        {
            return _customerService.GetCreditCards(
                (creditCards) =>
                {
                    _creditCard.SetModel(creditCards.ToJavaList());
                });
        }

        /// <summary>
        /// Serializes the list to a JSON string extra. GetCreditCardFromIntent reads it back under
        /// the same key.
        /// </summary>
        public static void SetCreditCardToIntent(Intent intent, JavaList<CreditCardModel> creditCards)
        {
            string json = Newtonsoft.Json.JsonConvert.SerializeObject(creditCards);
            intent.PutExtra(CreditCardsArgs, json);
        }

        public static void SetWithSavingToIntent(Intent intent)
        {
            intent.PutExtra(WithSavingArgs, true);
        }

        public static JavaList<CreditCardModel> GetCreditCardFromIntent(Intent intent)
        {
            string profile = intent.GetStringExtra(CreditCardsArgs);

            return JsonConvert.DeserializeObject<JavaList<CreditCardModel>>(profile);
        }

        public static void SetProcessDataIndependentlyToIntent(Intent intent)
        {
            intent.PutExtra(ProcessDataIndependentlyArgs, true);
        }

        public static bool GetProcessDataIndependentlyFromIntent(Intent intent)
        {
            return intent.GetBooleanExtra(ProcessDataIndependentlyArgs, false);
        }

        /// <summary>
        /// Without with-saving, Done either saves the cards or returns them to the caller before
        /// finishing. With with-saving, the activity finishes and any unsaved edits are dropped.
        /// </summary>
        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            if (!Intent.GetBooleanExtra(CreditCardActivity.WithSavingArgs, false))
            {
                Done();
            }
            else
            {
                this.Finish();
            }
        }

        /// <summary>
        /// For Back without with-saving, base.OnKeyDown is not called and Done decides when to
        /// finish. All other keys, and Back in with-saving mode, fall through to the base handling.
        /// </summary>
        public override bool OnKeyDown([GeneratedEnum] Keycode keyCode, KeyEvent e)
        {
            if (keyCode == Keycode.Back)
            {
                if (!Intent.GetBooleanExtra(CreditCardActivity.WithSavingArgs, false))
                {
                    Done();
                    return false;
                }
            }

            return base.OnKeyDown(keyCode, e);
        }

        /// <summary>
        /// async void, so callers do not wait. Finish is called from inside each branch once its
        /// work is done.
        /// </summary>
        private async void Done()
        {
            var creditCards = _creditCard.GetModel();
            if (_isProcessDataIndependently)
            {
                await RequestWrapper.ExecuteRequest(
                    this,
                    async (helper) =>
                    {
                        // The caller receives Result.Ok only after this save completes.
                        await _customerService.SaveCreditCards(creditCards.ToList());


                        SetResult(Result.Ok);
                        Finish();
                    },
                    new RequestWrapper.ExceptionHandler(
                        ex =>
                        {
                            DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument()
                            {
                                Text = ex.Message,
                                Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                                ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, (sender, dialog) =>
                                {
                                    dialog.Dismiss();
                                    // When the save fails, the error dialog must be dismissed
                                    // first, then the caller receives Result.FirstUser and no
                                    // data.
                                    SetResult(Result.FirstUser);
                                    Finish();
                                })
                            }, this);

                        }));
            }
            else
            {
                // Caller-managed mode returns the edited list under CreditCardsArgs. The caller
                // reads it with GetCreditCardFromIntent.
                var intent = new Intent();
                SetCreditCardToIntent(intent, creditCards.ToJavaList());
                SetResult(Result.Ok, intent);
                Finish();
            }
        }
    }
}
