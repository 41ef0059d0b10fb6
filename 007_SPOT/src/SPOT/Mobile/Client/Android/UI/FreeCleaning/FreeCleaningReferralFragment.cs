/*
 * Shows the invite form for one referral: a title greeting the customer, fields for the friend's
 * first name, last name and email, a contact picker button and a send button. The hosting activity
 * assigns customer and may prefill the fields before OnStart, which builds the title from
 * customer.FirstName. Sending validates the email, runs the service's email and referral checks,
 * sends the referral with the customer's code, confirms and clears the form. Picking a contact
 * asks for the contacts permission when needed, then opens FreeCleaningContactsActivity with the
 * customer as JSON.
 */
using System;
using System.Threading.Tasks;
using Android;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Provider;
using Android.Runtime;
using Android.Support.V4.Content;
using Android.Text;
using Android.Views;
using Android.Widget;

using Newtonsoft.Json;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.CreditCard;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.FreeCleaning
{
    public class FreeCleaningReferralFragment : RestoreFragment<GetCustomerReturnObject>
    {
        /// <summary>
        /// Assigned by FreeCleaningReferralActivity, not loaded here. SetTitles, SendReferral and
        /// ShowContactActivity all read it, so it must be set before OnStart.
        /// </summary>
        public GetCustomerReturnObject customer;

        private TextViewBase _lblReferralTitle;
        /// <summary>
        /// Public so the hosting activity can prefill them from a chosen contact.
        /// </summary>
        public EditWithIcon _etRefFirstName;
        public EditWithIcon _etRefLastName;
        public EditWithIcon _etRefEmail;
        private TextViewBase _btnLoadFromContacts;
        private TextViewBase _btnSendInvite;
        private CustomerService _customerService;

        /// <summary>
        /// Request code given to RequestPermissions and matched in OnRequestPermissionsResult to
        /// recognise this fragment's contacts request.
        /// </summary>
        private int myPermissionsRequestReadContacts = 11111;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            _customerService = VELRENIAApp.Services.Customer;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container,
            Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.FreeCleaningReferralFragmentLayout, container, false);
            ResourceHelpers.SetFrameworkImage(view.FindViewById<ImageView>(Resource.Id.thankyou_avatar), Settings.Views.General.CompanyLogo);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.title_thankyou), Settings.Views.Menu.MenuCaption, Settings.Views.General.ViewTitleFontBold, Settings.Views.General.PrimaryColor);

            _lblReferralTitle = view.FindViewById<TextViewBase>(Resource.Id.thankyou_title);
            ResourceHelpers.SetFrameworkLabelAttributes(_lblReferralTitle, Settings.Views.General.EmptyString, Settings.Views.General.ViewTitleFont, Settings.Views.General.PrimaryColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.your_first_name), Settings.Views.Referral.ThankYou2Caption, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

            _etRefFirstName = view.FindViewById<EditWithIcon>(Resource.Id.friend_first_name);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etRefFirstName, Settings.Views.General.InputFields.NameInputFieldIcon, Settings.Views.General.InputFields.FirstNameInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

            _etRefLastName = view.FindViewById<EditWithIcon>(Resource.Id.friend_last_name);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etRefLastName, Settings.Views.General.InputFields.NameInputFieldIcon, Settings.Views.General.InputFields.LastNameInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

            _etRefEmail = view.FindViewById<EditWithIcon>(Resource.Id.friend_email);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etRefEmail, Settings.Views.General.InputFields.EmailInputFieldIcon, Settings.Views.General.InputFields.EmailInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
            // Both name fields capitalise every character as typed; the email field keeps its
            // layout input type.
            _etRefFirstName.EditText.InputType = InputTypes.ClassText | InputTypes.TextFlagCapCharacters;
            _etRefLastName.EditText.InputType = InputTypes.ClassText | InputTypes.TextFlagCapCharacters;

            _btnLoadFromContacts = view.FindViewById<TextViewBase>(Resource.Id.btn_select_contacts);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnLoadFromContacts, Settings.Views.Referral.LoadFromContactsButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.SecondaryButtonForeColor, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            _btnSendInvite = view.FindViewById<TextViewBase>(Resource.Id.btn_send_invite);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnSendInvite, Settings.Views.General.Buttons.SendButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            SubscribeToEvents();
            return view;
        }

        public override void OnStart()
        {
            base.OnStart();
            // Nothing is fetched here; the title is built from the customer the activity supplied.
            RestoreFromModel();
        }

        private void SubscribeToEvents()
        {
            _btnLoadFromContacts.Click += BtnLoadFromContactsOnClick;
            _btnSendInvite.Click += BtnSendInviteOnClick;
        }

        private void SetTitles()
        {
            var val = Settings.Views.Referral.ThankYouCaption;
            // ThankYouCaption is formatted with the upper-cased first name, and that same text is
            // then made bold; e.g. a caption "Thanks {0}!" and name Ann give "Thanks ANN!" with
            // ANN in bold.
            _lblReferralTitle.SetText(string.Format(val, customer.FirstName.ToUpper()), TextView.BufferType.Normal);
            _lblReferralTitle.SetBoldPartText(customer.FirstName.ToUpper());
        }

        protected override void RestoreFromModel()
        {
            SetTitles();
        }

        private bool ValidateForm()
        {
            // A null or whitespace-only email counts as empty and shows the required message. Only
            // a non-empty value reaches the format check, so at most one toast appears.
            var result = !string.IsNullOrWhiteSpace((_etRefEmail.Text ?? string.Empty).Trim());
            if (!result)
                Toast.MakeText(Activity, Settings.Views.Login.EmailRequiredMessage, ToastLength.Long).Show();
            else
            {
                result = ValidateHelper.EmailAddress(_etRefEmail.Text);
                if (!result)
                {
                    string message = Settings.Views.Login.EmailInvalidMessage.Value;
                    Toast.MakeText(Activity, message, ToastLength.Long).Show();
                }
            }

            return result;
        }

        private async Task SendReferral()
        {
            // The referral carries the customer's own ReferralCode and asks for an email to be
            // sent. Names go as typed, even when empty, since only the email is validated.
            await _customerService.CreateReferralRequest(new CreateReferralRequestArgs
            {
                ReferralCode = customer.ReferralCode,
                EmailAddress = _etRefEmail.Text,
                FirstName = _etRefFirstName.Text,
                LastName = _etRefLastName.Text,
                SendEmail = true
            });
        }

        private async void BtnSendInviteOnClick(object sender, EventArgs eventArgs)
        {
           // The work lives in SendInvite so it can also be handed to the request wrapper below.
           await SendInvite();
        }

        private async Task SendInvite()
        {
            if (!ValidateForm())
            {
                return;
            }

            // SendInvite itself is the wrapper's second argument, so if the wrapper invokes it,
            // the form is validated again from the current field values.
            await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
            {
                // Both checks are awaited in order before anything is sent; if either throws, no
                // event is logged and no referral is created.
                await _customerService.CheckEmail(_etRefEmail.Text);
                await _customerService.CheckReferral(_etRefEmail.Text);

                // Stops before logging or sending when the fragment is no longer ready.
                if (IsNotReadyWork)
                    return;

                // The event is logged before the referral request, so it is recorded even if
                // SendReferral then fails.
                VELRENIAApp.EventLogger.NotifyEvent("referal_event", new Tuple<string, string>("value", "SEND_CODE"));
                await SendReferral();
                // Title and text use the friend's first name, read before the fields are cleared
                // below.
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = string.Format(Settings.Views.Referral.NotifiedMessageTitle.Value,
                        _etRefFirstName.Text),
                    Text = string.Format(Settings.Views.Referral.NotifiedMessageCaption.Value,
                        _etRefFirstName.Text),
                    ActiveButton =
                        DialogHelper.DialogHelperButtonArgs.CreateActiveButton(
                            Settings.Views.General.Buttons.OKButtonCaption.Value),
                }, Activity);
                // Fields are cleared only after the referral and the dialog, leaving the form
                // ready for the next invite.
                _etRefFirstName.Text = "";
                _etRefLastName.Text = "";
                _etRefEmail.Text = "";
            }, SendInvite);


        }

        private void BtnLoadFromContactsOnClick(object sender, EventArgs eventArgs)
        {
            // Without the contacts permission, the permission is requested and the method returns;
            // the contact list then opens from OnRequestPermissionsResult once the user grants it.
            if (ContextCompat.CheckSelfPermission(Context, Manifest.Permission.ReadContacts) != Permission.Granted)
            {
                RequestPermissions(new[] { Manifest.Permission.ReadContacts }, myPermissionsRequestReadContacts);
                return;
            }

            ShowContactActivity();
        }

        public override void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
            base.OnRequestPermissionsResult(requestCode, permissions, grantResults);

            if (requestCode == myPermissionsRequestReadContacts)
            {
                // An empty result or a denial leaves the screen as it is.
                if (grantResults.Length > 0 && grantResults[0] == Permission.Granted)
                {
                    ShowContactActivity();
                }
            }
        }

        private void ShowContactActivity()
        {
            VELRENIAApp.EventLogger.NotifyEvent("referal_event", new Tuple<string, string>("value", "LOAD_CONTACT"));

            var intent = new Intent(Activity, typeof(FreeCleaningContactsActivity));
            // The customer is passed on as JSON so FreeCleaningContactsActivity can forward it to
            // the referral screen it opens.
            intent.PutExtra("client", JsonConvert.SerializeObject(customer));
            StartActivity(intent);
        }
    }
}
