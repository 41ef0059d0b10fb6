/*
 * Supplies the rows for a ListView of gift cards. Each GetView call inflates a new row, styles
 * three caption labels and three value labels from the shared app settings, and then fills the
 * values from the card at that position. The list passed to the constructor is held by reference
 * and read through the indexer and Count, so a row shows whatever that list holds when the row is
 * drawn.
 */
using Android.Content;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Android.UI.GiftCards.Adapter
{
    /// <summary>
    /// Read-only adapter over a caller-supplied list. GiftCardsFragment builds a new one each time
    /// its filtered list changes.
    /// </summary>
    public class GiftCardAdapter : BaseAdapter<GiftCardModel>
    {
        private static AppSettings Settings => AndroidApp.Settings;

        readonly Context _context;
        private IList<GiftCardModel> _items;

        public GiftCardAdapter(Context context, IList<GiftCardModel> items)
        {
            _context = context;
            _items = items;
        }

        /// <summary>
        /// The row's position is also its id, so an id names the same card only while the list
        /// order stays the same.
        /// </summary>
        public override long GetItemId(int position)
        {
            return position;
        }

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            // Each call inflates a fresh row with attachToRoot false, leaving the parent ListView
            // to attach it.
            View view = LayoutInflater.FromContext(_context).Inflate(Resource.Layout.GiftCardsItem, parent, false);

            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvCardNumber), Settings.Views.GiftCards.CardNumberCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
            TextView cardValue = view.FindViewById<TextView>(Resource.Id.tvCardNumberValue);
            // Value labels start with the configured empty string in the regular font, while
            // captions use the bold font. The card's values are written over these starting values
            // below.
            ResourceHelpers.SetFrameworkLabelAttributes(cardValue, Settings.Views.General.EmptyString, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvBalance), Settings.Views.GiftCards.CardBalanceCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
            TextView balanceValue = view.FindViewById<TextView>(Resource.Id.tvBalanceValue);
            ResourceHelpers.SetFrameworkLabelAttributes(balanceValue, Settings.Views.General.EmptyString, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
            ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.tvActivated), Settings.Views.GiftCards.CardActivatedCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
            TextView activatedValue = view.FindViewById<TextView>(Resource.Id.tvActivatedValue);
            ResourceHelpers.SetFrameworkLabelAttributes(activatedValue, Settings.Views.General.EmptyString, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

            GiftCardModel card = this[position];
            cardValue.Text = card.AccountInfo;
            balanceValue.Text = card.Balance;
            // The activation label is written only when the card carries a date string; otherwise
            // it keeps its empty starting value. If TryParse rejects the string, dateStart holds
            // DateTime.MinValue and that value is shown. Date and time use the current culture's
            // short formats, joined by one space.
            if (!string.IsNullOrEmpty(card.ActivationDateTime))
            {
                DateTime.TryParse(card.ActivationDateTime, out DateTime dateStart);
                activatedValue.Text = string.Format("{0} {1}", dateStart.ToShortDateString(), dateStart.ToShortTimeString());
            }

            return view;
        }

        /// <summary>
        /// Count and the indexer read straight from the held list, so an out-of-range position
        /// throws from the list's own indexer.
        /// </summary>
        public override int Count => _items.Count;
        public override GiftCardModel this[int position]
        {
            get => _items[position];
        }
    }
}
