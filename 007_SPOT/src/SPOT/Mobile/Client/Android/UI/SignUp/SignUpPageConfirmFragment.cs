/*
 * Shows the last sign-up page, where the user reviews what they entered and can open the terms
 * dialog. OnCreate turns the terms setting into TermsRequirement, OnCreateView finds and styles
 * the labels, and RestoreFromModel fills them from the shared sign-up model once the base class
 * has loaded it. Agreeing in the terms dialog sets AcceptTerms on that model when acknowledgement
 * is required. SetModel and SetPartialSignupData are empty, so the base class's save step writes
 * the loaded model back with only that flag possibly changed.
 */
using System;
using System.Linq;
using Android.App;
using System.Drawing;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Address;
using SPOT.Mobile.Client.Android.UI.CreditCard;
using SPOT.Mobile.Client.Android.UI.Profile;
using SPOT.Mobile.Client.Android.UI.TermsOfUse;
using SPOT.Mobile.Client.Android.UI.Widget;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Validators;
using ZXing.Mobile;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    public class SignUpPageConfirmFragment : SignUpPageFragment
    {
        /// <summary>
        /// Request code handed to the terms dialog created in ShowAgreeTerms.
        /// </summary>
        private const int AgreeCode = 1000;
        private TextViewBase _signUpSelectServiceConfirmTitle;

        private TextView _tvSignUpConfirmFullName;
        private TextView _tvSignUpConfirmPhoneNumber;
        private TextView _tvSignUpConfirmEmail;
        private TextView _tvSignUpConfirmPrimaryAddress;
        private TextView _tvSignUpConfirmCCNumber;
        private TextView _tvSignUpConfirmCCExpiration;
        private TextView _tvAddressLabel;
        private TextViewBase _btnTerms;
        /// <summary>
        /// Kept in a field so OnDestroyView can remove exactly the delegate that OnCreateView
        /// added.
        /// </summary>
        private EventHandler _termsClickHandler;
        private string AgreeTag { get; set; } = "AgreeTag";
        /// <summary>
        /// Set once in OnCreate, then read by OnCreateView for the button's visibility, by the
        /// click callback, and by the dialog.
        /// </summary>
        public TermsRequirementType TermsRequirement { get; set; }
        public override void OnCreate(global::Android.OS.Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            var value = String.Empty;
            // The requirement setting counts only if a link or a body has text; a null value makes
            // its comparison false, so with a null link and an empty body the value stays empty
            // and the switch falls to NotProvided.
            if (FragmentWithContextProperty.Settings.Views.Signup.TermsAndConditionsContentLink.Value?.Length > 0 || FragmentWithContextProperty.Settings.Views.Signup.TermsAndConditionsContentBody.Value?.Length > 0)
            {
                // Upper-casing makes the match case-insensitive: "acknowledge" gives
                // AcknowledgeConfirm, and any unlisted word such as "hidden" gives NotProvided.
                value = FragmentWithContextProperty.Settings.Views.Signup.TermsAndConditionsRequirement.Value.ToUpper();
            }
            switch (value)
            {
                case "VISIBLE":
                    TermsRequirement = TermsRequirementType.Optional;
                    break;
                case "ACKNOWLEDGE":
                    TermsRequirement = TermsRequirementType.AcknowledgeConfirm;
                    break;
                default:
                    TermsRequirement = TermsRequirementType.NotProvided;
                    break;
            }
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, global::Android.OS.Bundle savedInstanceState)
        {
            
            var view = inflater.Inflate(Resource.Layout.fragment_signup_page_confirm, container, false);

            _signUpSelectServiceConfirmTitle = view.FindViewById<TextViewBase>(Resource.Id.tvSignUpSelectServiceConfirmTitle);
            // Label text starts as EmptyString; RestoreFromModel writes the real title once the
            // model is loaded.
            _signUpSelectServiceConfirmTitle.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString, FragmentWithContextProperty.Settings.Views.General.ViewTitleFont, FragmentWithContextProperty.Settings.Views.General.SecondaryColor);

            _tvSignUpConfirmFullName = view.FindViewById<TextView>(Resource.Id.tvSignUpConfirmFullName);
            _tvSignUpConfirmFullName.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString, 
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);
            _tvSignUpConfirmPhoneNumber = view.FindViewById<TextView>(Resource.Id.tvSignUpConfirmPhoneNumber);
            _tvSignUpConfirmPhoneNumber.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);
            _tvSignUpConfirmEmail = view.FindViewById<TextView>(Resource.Id.tvSignUpConfirmEmail);
            _tvSignUpConfirmEmail.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);
            _tvSignUpConfirmPrimaryAddress = view.FindViewById<TextView>(Resource.Id.tvSignUpConfirmPrimaryAddress);
            _tvSignUpConfirmPrimaryAddress.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);
            _tvSignUpConfirmCCNumber = view.FindViewById<TextView>(Resource.Id.tvSignUpConfirmCCNumber);
            _tvSignUpConfirmCCNumber.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);
            _tvSignUpConfirmCCExpiration = view.FindViewById<TextView>(Resource.Id.tvSignUpConfirmCCExpiration);
            _tvSignUpConfirmCCExpiration.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.General.EmptyString,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            // The terms button is looked up on the hosting activity, not on this page's inflated
            // view.
            _btnTerms = Activity.FindViewById<TextViewBase>(Resource.Id.tvSignUpTermsOfuse);

            _btnTerms.SetFrameworkButtonAttributes(FragmentWithContextProperty.Settings.Views.Signup.TermsAndConditionsLinkText,
                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LinkTitleFont,
                                                   true,
                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            // With no terms content or requirement the button is hidden, so the dialog cannot be
            // opened from here.
            _btnTerms.Visibility = TermsRequirement == TermsRequirementType.NotProvided ? ViewStates.Gone : ViewStates.Visible;
            _termsClickHandler = (sender, args) =>
            {
                // The callback runs only when the dialog raises Agree; in Optional mode agreeing
                // changes nothing on the model.
                ShowAgreeTerms(() =>
                {
                    if (TermsRequirement == TermsRequirementType.AcknowledgeConfirm)
                    {
                        // If the page has not loaded the model yet, load it from shared
                        // preferences first; this also refills the labels through
                        // RestoreFromModel.
                        if (model == null)
                        {
                            GetModelAndRestore();
                        }
                        // The flag lives only in memory until the base class's SetAndSaveModel
                        // writes the model, on Submit or on OnSaveInstanceState while this page is
                        // visible.
                        model.AcceptTerms = true;
                    }
                });
            };
            // The button belongs to the activity and outlives this view, so each OnCreateView adds
            // a handler that OnDestroyView must remove, or the handlers would pile up.
            _btnTerms.Click += _termsClickHandler;

            _tvAddressLabel = view.FindViewById<TextViewBase>(Resource.Id.tvSignUpAddressLabel);
            var _tvCreditCard = (TextView)view.FindViewById<TextViewBase>(Resource.Id.tvSignUpCreditCardLabel);
            _tvCreditCard.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.Signup.CreditCardCaption,
                                                          FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontBold,
                                                          FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);
            return view;
        }
        public override void OnDestroyView()
        {
            if (_btnTerms != null && _termsClickHandler != null)
            {
                _btnTerms.Click -= _termsClickHandler;
                _termsClickHandler = null;
            }
            base.OnDestroyView();
        }

        private void ShowAgreeTerms(Action access)
        {
            // A new dialog is built on each click, and the Agree handler belongs to that instance
            // only.
            var addTermsDialog = TermsOfUseDialogFragment.NewInstance(TermsOfUseType.SignUp, TermsRequirement, AgreeCode);
            addTermsDialog.Agree += (sender, args) => access();
            addTermsDialog.Show(FragmentManager, AgreeTag);
        }

        /// <summary>
        /// Called by the base class right after model is read from shared preferences, so model is
        /// set here.
        /// </summary>
        protected override void RestoreFromModel()
        {
            var userInfoModel = model.UserInfo;

            _tvSignUpConfirmFullName.Text = userInfoModel.FirstName + " " + userInfoModel.LastName;
            // Each phone number goes on its own line: numbers "555" and "777" show as "555", a
            // line break, then "777".
            _tvSignUpConfirmPhoneNumber.Text = string.Join(Environment.NewLine, userInfoModel.Phones.Select((PhoneModel r) => r.Number));
            _tvSignUpConfirmEmail.Text = userInfoModel.Email;

            // The upper-cased first name is put into the ConfirmTitle format string, then that
            // same text is bolded in the primary colour; with format "Thanks {0}!" and name "Ann"
            // the title reads "Thanks ANN!" with "ANN" in bold.
            var userName = model.UserInfo.FirstName.ToUpper();
            _signUpSelectServiceConfirmTitle.Text = string.Format(FragmentWithContextProperty.Settings.Views.Signup.ConfirmTitle.Value, userName);
            _signUpSelectServiceConfirmTitle.SetBoldPartText(userName, FragmentWithContextProperty.Settings.Views.General.PrimaryColor.Color());

            // With no billing info or no primary address, address is null and the address label
            // gets null text.
            var address = model?.BillingInfo?.PrimaryAddress;

            _tvSignUpConfirmPrimaryAddress.Text = address?.FullAddress();

            // The address caption is set here, on each restore, rather than in OnCreateView.
            _tvAddressLabel.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.Signup.CustomerAddressCaption,
                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontBold,
                                                   FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            // Any exception while reading the card fields is caught and ignored, so the rest of
            // the page stays filled; if BillingInfo is null, both card labels keep their earlier
            // text.
            try
            {
                _tvSignUpConfirmCCNumber.Text = model.BillingInfo.CardNumber.ValueOrEmpty();
                _tvSignUpConfirmCCExpiration.Text = model.BillingInfo.CardExpiration.ValueOrEmpty();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// This page edits no fields, so saving writes back the model as loaded, plus AcceptTerms
        /// if it was set.
        /// </summary>
        protected override void SetModel()
        {
        }
        public override void SetPartialSignupData()
        {
        }

    }
}
