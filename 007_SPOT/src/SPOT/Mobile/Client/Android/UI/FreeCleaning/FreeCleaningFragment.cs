/*
 * Shows the signed-in customer's referral offer. Captions and styles come from the referral
 * settings, and the referral code, reward points and cash credit are filled from a customer model
 * fetched in OnStart. Settings can hide the balance or credit parts of the layout. The invite
 * button passes the loaded model as JSON to FreeCleaningReferralActivity, which shows the invite
 * form.
 */
using System;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;

namespace SPOT.Mobile.Client.Android.UI.FreeCleaning
{
    public class FreeCleaningFragment : RestoreFragment<GetCustomerReturnObject>
    {
        private CustomerService _customerService;

        private Button _btnInvite;

        private TextView _sReferralCode;

        private TextView _sCashCreditCaption;

        private TextView _sCashCredit;

        private TextView _sRewardsBalanceCaption;

        private TextView _sRewardsBalance;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // Taken in OnCreate so it is available before OnStart issues the customer request.
            _customerService = VELRENIAApp.Services.Customer;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container,
            Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.FreeCleaningFragmentLayout, container, false);

            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.freecleaning_text_info), Settings.Views.Referral.OfferCaption.ValueWithResolvedTokens(), Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.freecleaning_offer_desc), Settings.Views.Referral.OfferDetailsCaption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

            _btnInvite = view.FindViewById<Button>(Resource.Id.btn_invite);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnInvite, Settings.Views.Referral.InviteFriendsButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.freecleaning_info_caption), Settings.Views.Referral.CodeCaption, Settings.Views.General.LabelAppearance.SmallLabelFont, Settings.Views.General.LabelAppearance.TextColor);
            _sReferralCode = view.FindViewById<TextView>(Resource.Id.freecleaning_code);
            // The value labels start with the empty-string setting and get their text in
            // RestoreFromModel once a customer is loaded.
            ResourceHelpers.SetFrameworkLabelAttributes(_sReferralCode, Settings.Views.General.EmptyString, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);

            _sCashCreditCaption = view.FindViewById<TextView>(Resource.Id.currentcredit_caption);
            _sCashCredit = view.FindViewById<TextView>(Resource.Id.sCashCredit);
            _sRewardsBalanceCaption = view.FindViewById<TextView>(Resource.Id.rewardbalance_caption);
            _sRewardsBalance = view.FindViewById<TextView>(Resource.Id.rewardbalance);

            // Hiding the balance removes the code block and the placeholder, and hiding credit
            // removes the code block and the credit block. As a result, freecleaning_code_block is
            // gone whenever either flag is set.
            if (!Settings.Views.Referral.BalanceHidden)
            {
                ResourceHelpers.SetFrameworkLabelAttributes(_sRewardsBalanceCaption, Settings.Views.Referral.RewardBalanceCaption, Settings.Views.General.LabelAppearance.SmallLabelFont, Settings.Views.General.LabelAppearance.TextColor);
                ResourceHelpers.SetFrameworkLabelAttributes(_sRewardsBalance, Settings.Views.General.EmptyString, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);
            }
            else
            {
                view.FindViewById(Resource.Id.freecleaning_code_block).Visibility = ViewStates.Gone;
                view.FindViewById(Resource.Id.placeholder).Visibility = ViewStates.Gone;
            }

            if (!Settings.Views.Referral.CreditHidden)
            {
                ResourceHelpers.SetFrameworkLabelAttributes(_sCashCredit, Settings.Views.General.EmptyString, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);
                ResourceHelpers.SetFrameworkLabelAttributes(_sCashCreditCaption, Settings.Views.Referral.CreditCaption, Settings.Views.General.LabelAppearance.SmallLabelFont, Settings.Views.General.LabelAppearance.TextColor);
            }
            else
            {
                view.FindViewById(Resource.Id.freecleaning_code_block).Visibility = ViewStates.Gone;
                view.FindViewById(Resource.Id.account_credit_block).Visibility = ViewStates.Gone;
            }

            SubscribeToEvents();
            return view;
        }

        public override async void OnStart()
        {
            base.OnStart();
            // The customer is requested only while no model is held, so a fragment that already
            // has one skips the network call.
            if (Model == null)
            {
                await RequestWrapper.ExecuteRequest(Activity, async helper =>
                {
                    try
                    {
                        await _customerService.GetCustomer(model =>
                        {
                            // Model is stored before the readiness check, so the fetched customer
                            // is kept even when the views can't be filled yet; RestoreFromModel
                            // repeats the same guard.
                            Model = model;

                            if (IsNotReadyWork)
                                return;

                            RestoreFromModel();
                        }, CachePolicy.Remote);
                    }
                    catch (SPOTAPILoginException exc)
                    {
                        // A login failure from the service ends the session through LogoutHandler
                        // instead of filling the screen.
                        LogoutHandler.PerformLogout(Activity, exc);
                    }
                });
            }
        }

        private void SubscribeToEvents()
        {
            _btnInvite.Click += BtnInviteOnClick;
        }

        protected override void RestoreFromModel()
        {
            // Does nothing until a model exists and the fragment is ready, so it can be called
            // early without touching the views.
            if (Model == null || IsNotReadyWork)
                return;

            _sReferralCode.Text = Model.ReferralCode;
            string caption = Settings.Views.Profile.RewardPointsCaption.Value;
            // The points are cast to int, dropping any fraction, and formatted with "D" into the
            // profile caption; e.g. 12.7 points with a caption "{0} pts" give "12 pts". Cash
            // credit always shows two decimal places, so 5 becomes 5.00.
            _sRewardsBalance.Text = string.Format(caption, ((int) Model.FBPoints).ToString("D"));
            _sCashCredit.Text = Model.CashCreditBalance.ToString("0.00");
        }

        private void BtnInviteOnClick(object sender, EventArgs eventArgs)
        {
            // Ignored until the customer has loaded, since the next screen needs it.
            if (Model == null)
                return;

            var intent = new Intent(Context, typeof(FreeCleaningReferralActivity));
            // The whole model goes into the "client" extra, and FreeCleaningReferralActivity
            // deserializes it back into a GetCustomerReturnObject.
            intent.PutExtra("client", JsonConvert.SerializeObject(Model));
            StartActivity(intent);
        }
    }
}
