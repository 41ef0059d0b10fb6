using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.OS;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;

namespace SPOT.Mobile.Client.Android.UI.ContactUs
{
    /// <summary>
    /// Feedback to the store, opened from Help with the customer's stores in the "stores" extra:
    /// what it is about (a store, the pickup or the delivery), a rating and comments, sent with SaveCustomerFeedback.
    /// </summary>
    [Activity(Label = "ContactUsActivity")]
    public class ContactUsActivity : AuthorizeActivity
    {
        private readonly List<SaveCustomerFeedbackParams> _subjects = new List<SaveCustomerFeedbackParams>();
        private Spinner _spSubject;
        private RatingBar _rbRating;
        private EditText _etComments;
        private Button _btnSend;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Feedback.ViewTitle.Value;
            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.ContactUsActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            var stores = JsonConvert.DeserializeObject<GetStoreListReturnObject>(Intent.GetStringExtra("stores") ?? "[]");
            var labels = new List<string>();
            foreach (var store in stores.Where(s => s != null))
            {
                _subjects.Add(new SaveCustomerFeedbackParams { FeedbackCategory = "Store", FeedbackSpecifier = store.StoreID.ToString() });
                labels.Add(store.StoreName);
            }
            _subjects.Add(new SaveCustomerFeedbackParams { FeedbackCategory = "Pickup" });
            labels.Add(Settings.Views.Feedback.ListPickupCaption.Value);
            _subjects.Add(new SaveCustomerFeedbackParams { FeedbackCategory = "Delivery" });
            labels.Add(Settings.Views.Feedback.ListDeliveryCaption.Value);

            _spSubject = FindViewById<Spinner>(Resource.Id.spFeedbackSubject);
            _spSubject.Adapter = new ArrayAdapter<string>(this, global::Android.Resource.Layout.SimpleSpinnerItem, labels);

            _rbRating = FindViewById<RatingBar>(Resource.Id.rbFeedbackRating);

            _etComments = FindViewById<EditText>(Resource.Id.etFeedbackComments);
            _etComments.SetFrameworkEditWithIconAttributes(Settings.Views.Feedback.InputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont,
                Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
            _etComments.TextChanged += (sender, args) => _btnSend.Enabled = !string.IsNullOrWhiteSpace(_etComments.Text);

            _btnSend = FindViewById<Button>(Resource.Id.btnSendFeedback);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnSend, Settings.Views.General.Buttons.SendButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            _btnSend.Enabled = false;
            _btnSend.Click += async (sender, args) => await Send();
        }

        private async System.Threading.Tasks.Task Send()
        {
            var subject = _subjects[System.Math.Max(_spSubject.SelectedItemPosition, 0)];
            var feedback = new SaveCustomerFeedbackParams
            {
                Source = "Android",
                FeedbackCategory = subject.FeedbackCategory,
                FeedbackSpecifier = subject.FeedbackSpecifier,
                Rating = (int)_rbRating.Rating,
                Comments = _etComments.Text.Trim()
            };

            await RequestWrapper.ExecuteRetriableRequest(this, async helper =>
            {
                try
                {
                    await VELRENIAApp.Services.Customer.SaveCustomerFeedback(feedback);
                }
                catch (SPOTAPILoginException e)
                {
                    LogoutHandler.PerformLogout(this, e);
                    return;
                }

                helper.HideProgressBarHolder();
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = Settings.Views.Feedback.FeedbackPopupTitle.Value,
                    Text = Settings.Views.Feedback.FeedbackPopupMessage.Value,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, (o, dialog) =>
                    {
                        dialog.Dismiss();
                        Finish();
                    })
                }, this);
            }, Send);
        }
    }
}
