/*
 * Shows the details of one gift card. OnCreateView inflates the layout, styles the captions and
 * value labels, and keeps references to the value labels and the barcode image. SetModel then
 * stores the card and fills those views through RestoreFromModel. RestoreFromModel writes into
 * fields that OnCreateView sets, so the view must exist before SetModel is called. The hosting
 * activity meets this by looking up the fragment after SetContentView.
 */
using Android.Content;
using Android.Graphics;
using Android.OS;
using Android.Util;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using SPOT.Mobile.Client.Core.UI.GiftCard.Validators;
using System;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.UI.GiftCards
{
    public class GiftCardDetailsFragment : RestoreFragment<GiftCardModel>
    {
        private TextView _tvCardNumberValue;
        private TextView _tvBalanceValue;
        private TextView _tvActivatedValue;
        private ImageView _imgBarcode;

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.GiftCardsDetailsFragment, container, false);

            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvCardNumber), Settings.Views.GiftCards.CardNumberCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvBalance), Settings.Views.GiftCards.CardBalanceCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvActivated), Settings.Views.GiftCards.CardActivatedCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);

            _tvCardNumberValue = view.FindViewById<TextView>(Resource.Id.tvCardNumberValue);
            // Value labels start empty in the regular font, while the captions above use the bold
            // font.
            ResourceHelpers.SetFrameworkLabelAttributes(_tvCardNumberValue, string.Empty, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
            _tvBalanceValue = view.FindViewById<TextView>(Resource.Id.tvBalanceValue);
            ResourceHelpers.SetFrameworkLabelAttributes(_tvBalanceValue, string.Empty, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
            _tvActivatedValue = view.FindViewById<TextView>(Resource.Id.tvActivatedValue);
            ResourceHelpers.SetFrameworkLabelAttributes(_tvActivatedValue, string.Empty, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
            _imgBarcode = view.FindViewById<ImageView>(Resource.Id.imgBarcode);

            return view;
        }

        /// <summary>
        /// Stores the card in Model and fills the views right away instead of waiting for a
        /// restore.
        /// </summary>
        public virtual void SetModel(GiftCardModel model)
        {
            Model = model;
            RestoreFromModel();
        }

        protected override void RestoreFromModel()
        {
            _tvCardNumberValue.Text = Model.AccountInfo;
            _tvBalanceValue.Text = Model.Balance;
            // The activation label is written only when a date string is present. A string that
            // TryParse rejects leaves dateStart at DateTime.MinValue, and that value is shown.
            if (!string.IsNullOrEmpty(Model.ActivationDateTime))
            {
                DateTime.TryParse(Model.ActivationDateTime, out DateTime dateStart);
                _tvActivatedValue.Text = string.Format("{0} {1}", dateStart.ToShortDateString(), dateStart.ToShortTimeString());
            }

            // The barcode is a base64 PNG that may carry a data-URI prefix. The prefix is removed,
            // the rest is decoded to bytes and then to a Bitmap, and the Bitmap is scaled to 800
            // by 800 pixels with filtering off, which keeps the bar edges hard.
            if (!string.IsNullOrEmpty(Model.GiftCardBarcode))
            {
                byte[] b = Base64.Decode(Model.GiftCardBarcode.Replace("data:image/png;base64,", ""), Base64Flags.Default);
                Bitmap bmp = BitmapFactory.DecodeByteArray(b, 0, b.Length);
                _imgBarcode.SetImageBitmap(Bitmap.CreateScaledBitmap(bmp, 800, 800, false));
            }
        }

        /// <summary>
        /// Completes at once with true; nothing is saved.
        /// </summary>
        public Task<bool> Save()
        {
            return Task.FromResult(true);
        }
    }
}
