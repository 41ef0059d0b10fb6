/*
 * Shows either the user signup terms or the route pickup terms in a dialog, taking every caption,
 * link and body from the app settings. NewInstance packs the terms type, the requirement mode and
 * a request code into the arguments bundle. OnCreate unpacks these before OnCreateView builds the
 * view. In View mode there is only a close button. Otherwise a checkbox gates the accept button,
 * and a cancel button is offered. Every button ends in SetResult, which raises Agree or Disagree,
 * reports the result to the target fragment or to this fragment, and dismisses the dialog.
 */
using System;
using Android.App;
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Enums;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using AlertDialog = Android.App.AlertDialog;
using Android.Graphics;
using Android.Webkit;
using Android.Locations;

namespace SPOT.Mobile.Client.Android.UI.TermsOfUse
{
    public class TermsOfUseDialogFragment : DialogFragment
    {
        private CheckBox _cbAgree;
        private Button _btnAccept, _btnCancel;
        private WebView _tvTerm;

        /// <summary>
        /// Bundle key for the request code. AgreeArg below is a public settable key, so it must
        /// hold the same value when NewInstance writes it and when OnCreate reads it, or the lookup
        /// returns 0.
        /// </summary>
        private static readonly string RequestCodeArgs = "RequestCodeArgs";
        public static string AgreeArg { get; set; } = "AgreeArg";
        private static AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Passed back unchanged in SetResult so the receiver can match the result to its request.
        /// </summary>
        private int RequestCode { get; set; }
        private TermsRequirementType AgreeToTerms { get; set; }
        /// <summary>
        /// Mirrors the checkbox. It starts false on a new instance, so the accept button begins
        /// disabled.
        /// </summary>
        private bool AcceptTerms { get; set; }
        private TermsOfUseType Type { get; set; }
        /// <summary>
        /// Both events start with an empty handler, so SetResult can invoke them without a null
        /// check even when nobody has subscribed.
        /// </summary>
        public event EventHandler Agree = (sender, args) => { };
        public event EventHandler Disagree = (sender, args) => { };

        public override Dialog OnCreateDialog(Bundle savedInstanceState)
        {
            Dialog dialog = base.OnCreateDialog(savedInstanceState);
            dialog.RequestWindowFeature(1);
            return dialog;
        }

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            // All three values come from the Arguments set by NewInstance. A key that is absent
            // from the bundle reads as 0.
            RequestCode = Arguments.GetInt(RequestCodeArgs);
            AgreeToTerms = (TermsRequirementType) Arguments.GetInt(AgreeArg);
            // This literal key must match the one written in NewInstance.
            Type = (TermsOfUseType) Arguments.GetInt("TermsOfUseType");
        }

        public override void OnSaveInstanceState(Bundle outState)
        {
            base.OnSaveInstanceState(outState);
            // Written under the same key that NewInstance uses for the arguments.
            outState.PutInt(AgreeArg, (int)AgreeToTerms);
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            Rect displayRectangle = new Rect();
            Activity.Window.DecorView.GetWindowVisibleDisplayFrame(displayRectangle);
            View view = inflater.Inflate(Resource.Layout.fragment_terms_of_use, container, false);
            // Sets a minimum width of 90% of the visible window frame. For example, a frame 1080
            // px wide gives (int)(1080*0.9f) = 972.
            view.SetMinimumWidth((int) (displayRectangle.Width()*0.9f));

            _tvTerm = view.FindViewById<WebView>(Resource.Id.termsText);
            // With a plain WebViewClient set, pages the terms link to load inside this WebView
            // rather than being handed to another app.
            _tvTerm.SetWebViewClient(new WebViewClient());

            // The User type reads the Signup settings, and any other type reads the RoutePickup
            // settings. Apart from the source, both branches style the same six labels the same
            // way and pick the content the same way.
            if (Type == TermsOfUseType.User)
            {
                TextView termsAndConditionsTitle = view.FindViewById<TextView>(Resource.Id.termsAndConditionsTitle);
                // Each label is hidden when NullIfEmpty returns null for its text. Otherwise it is
                // shown with the given font and colour.
                termsAndConditionsTitle.Visibility = Settings.Views.Signup.TermsAndConditionsTitle.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsAndConditionsTitle.SetFrameworkLabelAttributes(Settings.Views.Signup.TermsAndConditionsTitle, Settings.Views.General.ViewTitleFont, Settings.Views.General.PrimaryColor);

                TextView termsAndConditionsCaption = view.FindViewById<TextView>(Resource.Id.termsAndConditionsCaption);
                termsAndConditionsCaption.Visibility = Settings.Views.Signup.TermsOfServiceCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsAndConditionsCaption.SetFrameworkLabelAttributes(Settings.Views.Signup.TermsOfServiceCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);

                TextView privacyCaption = view.FindViewById<TextView>(Resource.Id.privacyCaption);
                privacyCaption.Visibility = Settings.Views.Signup.TermsPrivacyPolicyCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                privacyCaption.SetFrameworkLabelAttributes(Settings.Views.Signup.TermsPrivacyPolicyCaption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

                TextView termsHostGuaranteeCaption = view.FindViewById<TextView>(Resource.Id.termsHostGuaranteeCaption);
                termsHostGuaranteeCaption.Visibility = Settings.Views.Signup.TermsHostGuaranteeCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsHostGuaranteeCaption.SetFrameworkLabelAttributes(Settings.Views.Signup.TermsHostGuaranteeCaption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

                TextView termsCancelCaption = view.FindViewById<TextView>(Resource.Id.termsCancelCaption);
                // This reuses TermsOfServiceCaption, so the cancel caption shows or hides together
                // with the caption above it, but in the regular label font.
                termsCancelCaption.Visibility = Settings.Views.Signup.TermsOfServiceCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsCancelCaption.SetFrameworkLabelAttributes(Settings.Views.Signup.TermsOfServiceCaption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.PrimaryColor);

                TextView termsOtherCharges = view.FindViewById<TextView>(Resource.Id.termsOtherCharges);
                termsOtherCharges.Visibility = Settings.Views.Signup.TermsOtherChargesText.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsOtherCharges.SetFrameworkLabelAttributes(Settings.Views.Signup.TermsOtherChargesText, Settings.Views.General.LabelAppearance.SmallLabelFontLight, Settings.Views.General.LabelAppearance.TextColor);

                // A null link gives null > 0, which is false, so both a null link and an empty
                // link fall back to rendering the HTML body inline.
                if (Settings.Views.Signup.TermsAndConditionsContentLink.Value?.Length > 0)
                {
                    _tvTerm.LoadUrl(Settings.Views.Signup.TermsAndConditionsContentLink.Value);
                }
                else
                {
                    _tvTerm.LoadData(Settings.Views.Signup.TermsAndConditionsContentBody.Value, "text/html", "UTF-8");
                }
                
            }
            else
            {

                TextView termsAndConditionsTitle = view.FindViewById<TextView>(Resource.Id.termsAndConditionsTitle);
                termsAndConditionsTitle.Visibility = Settings.Views.RoutePickup.TermsAndConditionsTitle.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsAndConditionsTitle.SetFrameworkLabelAttributes(Settings.Views.RoutePickup.TermsAndConditionsTitle, Settings.Views.General.ViewTitleFont, Settings.Views.General.PrimaryColor);

                TextView termsAndConditionsCaption = view.FindViewById<TextView>(Resource.Id.termsAndConditionsCaption);
                termsAndConditionsCaption.Visibility = Settings.Views.RoutePickup.TermsOfServiceCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsAndConditionsCaption.SetFrameworkLabelAttributes(Settings.Views.RoutePickup.TermsOfServiceCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);

                TextView privacyCaption = view.FindViewById<TextView>(Resource.Id.privacyCaption);
                privacyCaption.Visibility = Settings.Views.RoutePickup.TermsPrivacyPolicyCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                privacyCaption.SetFrameworkLabelAttributes(Settings.Views.RoutePickup.TermsPrivacyPolicyCaption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

                TextView termsHostGuaranteeCaption = view.FindViewById<TextView>(Resource.Id.termsHostGuaranteeCaption);
                termsHostGuaranteeCaption.Visibility = Settings.Views.RoutePickup.TermsHostGuaranteeCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsHostGuaranteeCaption.SetFrameworkLabelAttributes(Settings.Views.RoutePickup.TermsHostGuaranteeCaption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

                TextView termsCancelCaption = view.FindViewById<TextView>(Resource.Id.termsCancelCaption);
                termsCancelCaption.Visibility = Settings.Views.RoutePickup.TermsOfServiceCaption.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsCancelCaption.SetFrameworkLabelAttributes(Settings.Views.RoutePickup.TermsOfServiceCaption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.PrimaryColor);

                TextView termsOtherCharges = view.FindViewById<TextView>(Resource.Id.termsOtherCharges);
                termsOtherCharges.Visibility = Settings.Views.RoutePickup.TermsOtherChargesText.Value.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                termsOtherCharges.SetFrameworkLabelAttributes(Settings.Views.RoutePickup.TermsOtherChargesText, Settings.Views.General.LabelAppearance.SmallLabelFontLight, Settings.Views.General.LabelAppearance.TextColor);

                // The same choice for route pickup: a non-empty link loads as a page, and
                // otherwise the HTML body is rendered inline.
                if (Settings.Views.RoutePickup.TermsAndConditionsContentLink.Value?.Length > 0)
                {
                    _tvTerm.LoadUrl(Settings.Views.RoutePickup.TermsAndConditionsContentLink.Value);
                }
                else
                {
                    _tvTerm.LoadData(Settings.Views.RoutePickup.TermsAndConditionsContentBody.Value, "text/html", "UTF-8");
                }
            }

            _cbAgree = view.FindViewById<CheckBox>(Resource.Id.checkBoxAcceptTerms);
            _btnCancel = view.FindViewById<Button>(Resource.Id.btnCancel);
            _btnAccept = view.FindViewById<Button>(Resource.Id.btnAccept);

            // View mode is read-only. The checkbox and the cancel button are hidden, and the
            // accept button becomes an always-enabled close button that still reports Ok, so
            // closing raises Agree.
            if (AgreeToTerms == TermsRequirementType.View)
            {
                _cbAgree.Visibility = ViewStates.Gone;
                _btnAccept.SetFrameworkButtonAttributes(Settings.Views.General.Buttons.CloseButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFont, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
                _btnAccept.Enabled = true;
                _btnAccept.Click += (sender, args) =>
                {
                    SetResult(RequestCode, Result.Ok);
                };

                _btnCancel.Visibility = ViewStates.Gone;
            }
            else
            {
                //set initial text
                if (Type == TermsOfUseType.User)
                {
                    _cbAgree.SetFrameworkLabelAttributes(Settings.Views.Signup.TermsAgreementText, Settings.Views.General.LabelAppearance.LinkTitleFont, Settings.Views.General.LabelAppearance.TextColor);
                }
                else
                {
                    _cbAgree.SetFrameworkLabelAttributes(Settings.Views.RoutePickup.TermsAgreementText, Settings.Views.General.LabelAppearance.LinkTitleFont, Settings.Views.General.LabelAppearance.TextColor);
                }

                // The checkbox starts from AcceptTerms. The handler keeps AcceptTerms and the
                // accept button's enabled state in step with every toggle.
                _cbAgree.Checked = AcceptTerms;
                _cbAgree.CheckedChange += (sender, args) =>
                {
                    AcceptTerms = _cbAgree.Checked;
                    _btnAccept.Enabled = AcceptTerms;
                };

                _btnAccept.SetFrameworkButtonAttributes(Settings.Views.General.Buttons.AcceptButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFont, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
                // The button stays disabled until the box is checked. For example, a new dialog
                // has AcceptTerms false, so Accept cannot be pressed.
                _btnAccept.Enabled = AcceptTerms;
                _btnAccept.Click += (sender, args) =>
                {
                    SetResult(RequestCode, Result.Ok);
                };

                _btnCancel.SetFrameworkButtonAttributes(Settings.Views.General.Buttons.CancelButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFont, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
                // Cancel reports Canceled, which raises Disagree before the dialog closes.
                _btnCancel.Click += (sender, args) =>
                {
                    SetResult(RequestCode, Result.Canceled);
                };
            }

            return view;
        }

        /// <summary>
        /// Ok raises Agree and Canceled raises Disagree. Any other result raises neither but is
        /// still forwarded. The result goes to TargetFragment when the caller set one, and
        /// otherwise to this fragment's own OnActivityResult. The data intent is always null.
        /// </summary>
        private void SetResult(int requestCode, Result result)
        {
            if (result == Result.Ok)
            {
                Agree(this, EventArgs.Empty);
            }
            else if (result == Result.Canceled)
            {
                Disagree(this, EventArgs.Empty);
            }

            if(TargetFragment != null)
                TargetFragment.OnActivityResult(requestCode, result, null);
            else
                OnActivityResult(requestCode, result, null);

            // Dismissal comes last, after the events and the result callback have run.
            Dismiss();
        }

        /// <summary>
        /// Builds the dialog with all three values OnCreate reads, so this is how an instance
        /// should be made. A directly constructed instance has no Arguments for OnCreate to read.
        /// </summary>
        public static TermsOfUseDialogFragment NewInstance(TermsOfUseType type, TermsRequirementType agreeToTerms, int requestCode)
        {
            TermsOfUseDialogFragment fragment = new TermsOfUseDialogFragment();
            Bundle args = new Bundle();
            args.PutInt("TermsOfUseType", (int)type);
            args.PutInt(AgreeArg, (int)agreeToTerms);
            args.PutInt(RequestCodeArgs, requestCode);

            fragment.Arguments = args;
            return fragment;
        }
    }
}
