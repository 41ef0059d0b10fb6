/*
 * Dialog that asks for a gift card number and returns it to the fragment that opened it.
 * NewInstance stores a request code in the arguments, and OnCreate reads it back. OnCreateView
 * styles the title, caption, input field and the OK and Cancel buttons from app settings. OK
 * checks the number with AddGiftCardModelValidator and reports Ok only when the check passes;
 * Cancel reports Canceled. Either result calls the target fragment's OnActivityResult with an
 * Intent holding the typed text and then closes the dialog, so the caller must set a target
 * fragment before showing it.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using SPOT.Mobile.Client.Core.UI.GiftCard.Validators;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using System.Linq;

namespace SPOT.Mobile.Client.Android.UI.GiftCards
{
    public class GiftCardsAddDialogFragment : DialogFragment
    {
        /// <summary>
        /// Held so that a new validation message can cancel the previous toast instead of waiting
        /// behind it.
        /// </summary>
        protected Toast ShowErorsToast;

        /// <summary>
        /// The same key names the request code in the arguments Bundle and the card number extra in
        /// the result Intent. The two sit in different containers, so they do not collide.
        /// </summary>
        private static readonly string GiftCodeArgs = nameof(GiftCodeArgs);

        private EditWithIcon _etGiftCardsNumber;

        private static AppSettings Settings => AndroidApp.Settings;

        private int RequestCode { get; set; }

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            // Arguments must already be set, as NewInstance does; a dialog created with only the
            // constructor has no Bundle here.
            RequestCode = Arguments.GetInt(GiftCodeArgs);
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.GiftCardsAddDialogFragment, container, false);

            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvTitle), Settings.Views.GiftCards.LinkGiftCardPopupTitle, Settings.Views.General.ViewTitleFont, Settings.Views.General.PrimaryColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvCaption), Settings.Views.GiftCards.LinkGiftCardCaption, Settings.Views.General.LabelAppearance.LabelFontSemibold, Settings.Views.General.LabelAppearance.TextColor);

            TextView btnOK = (TextView)view.FindViewById(Resource.Id.btnOk);
            ResourceHelpers.SetFrameworkButtonAttributes(btnOK, Settings.Views.General.Buttons.OKButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            TextView btnCancel = (TextView)view.FindViewById(Resource.Id.btnCancel);
            ResourceHelpers.SetFrameworkButtonAttributes(btnCancel, Settings.Views.General.Buttons.CancelButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.SecondaryButtonForeColor, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            _etGiftCardsNumber = view.FindViewById<EditWithIcon>(Resource.Id.etGiftCardsNumber);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etGiftCardsNumber, Settings.Views.GiftCards.LinkGiftCardInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

            btnOK.Click += (sender, args) =>
            {
                // When the check fails, the dialog stays open so the user can correct the number.
                AddGiftCardModel giftCard = new AddGiftCardModel(_etGiftCardsNumber.Text);
                if (Validate(giftCard))
                {
                    SetResult(RequestCode, Result.Ok);
                }
            };
            btnCancel.Click += (sender, args) =>
            {
                SetResult(RequestCode, Result.Canceled);
            };

            return view;
        }

        private bool Validate(AddGiftCardModel model)
        {
            ModelValidationResult validationResult = new AddGiftCardModelValidator().Validate(Settings, model);
            if (!validationResult.IsValid)
            {
                ShowErorsToast?.Cancel();
                // Messages from every failed rule are joined, one per line, into a single short
                // toast.
                ShowErorsToast = Toast.MakeText(Context, string.Join(System.Environment.NewLine, validationResult.Results.Select(r => r.ErrorMessage).ToList()), ToastLength.Short);
                ShowErorsToast.Show();
                return false;
            }

            return true;
        }

        /// <summary>
        /// The typed number is sent back even on Cancel, so the receiver must check the result code
        /// before using it, as GiftCardsFragment does.
        /// </summary>
        private void SetResult(int requestCode, Result result)
        {
            Intent intent = new Intent();
            intent.PutExtra(GiftCodeArgs, _etGiftCardsNumber.Text);
            // Calls the target directly, so its handler starts before Dismiss runs.
            TargetFragment.OnActivityResult(requestCode, result, intent);
            Dismiss();
        }

        public static string GetGiftCardsNumberFromIntent(Intent intent)
        {
            return intent.GetStringExtra(GiftCodeArgs);
        }

        /// <summary>
        /// Factory to use when opening the dialog: it puts requestCode under GiftCodeArgs in the
        /// arguments, which OnCreate reads.
        /// </summary>
        public static GiftCardsAddDialogFragment NewInstance(int requestCode)
        {
            var dialog = new GiftCardsAddDialogFragment();
            var bundle = new Bundle();
            bundle.PutInt(GiftCodeArgs, requestCode);
            dialog.Arguments = bundle;

            return dialog;
        }
    }
}
