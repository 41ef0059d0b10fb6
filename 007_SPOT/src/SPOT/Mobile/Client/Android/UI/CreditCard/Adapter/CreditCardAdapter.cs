/*
 * Shows the user's credit cards in a RecyclerView as one flat list of section headers and card
 * rows. When editing is allowed, the rows can be reordered by dragging and removed. Update filters
 * and orders the card models and builds _items, which every other method indexes by adapter
 * position. GetItemId, GetPositionForId and the drag hiding in OnBindViewHolder all use the same
 * id, taken from card number plus expiration, so a row can be tracked while CanMove swaps entries
 * in _items. OnDrop hands the reordered list to ReorderHappened subscribers, and taps on the
 * primary header or a remove button go out through OnSelect and OnRemove.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Graphics;
using Android.Runtime;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Profile.Adapter.DragSortAdapter;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code.Extension;

namespace SPOT.Mobile.Client.Android.UI.CreditCard.Adapter
{
    public class CreditCardAdapter : DragSortAdapter, View.IOnClickListener
    {
        /// <summary>
        /// Read once when the class is first used; supplies the two section header titles.
        /// </summary>
        private static AppSettings Settings = AndroidApp.Settings;
        private readonly Context _context;
        private List<CreditCardItem> _items;
        private readonly bool _canEdit;
        /// <summary>
        /// Starts with an empty handler so OnDrop can raise it without a null check even when
        /// nobody has subscribed.
        /// </summary>
        public event EventHandler<List<CreditCardItem>> ReorderHappened = (sender, args) => { };
        /// <summary>
        /// Called from OnClick when the default header's select label is tapped; it must be
        /// assigned before that tap or the call throws.
        /// </summary>
        public Action OnSelect;
        /// <summary>
        /// Receives the tapped row's item; it must be assigned when canEdit is true, because the
        /// remove handler calls it without a null check.
        /// </summary>
        public Action<CreditCardItem> OnRemove;
        /// <summary>
        /// Used both as the view type of the empty placeholder row and as the id or position
        /// returned when nothing matches.
        /// </summary>
        private const int NoneType = -1;
        private const int HeaderType = 0;
        private const int RowType = 1;
        public CreditCardAdapter(RecyclerView v, List<CreditCardModel> items, bool canEdit) : base(v)
        {
            _context = v.Context;
            _canEdit = canEdit;
            // Builds _items before any layout pass; every other member assumes _items is not null.
            Update(items);
        }

        /// <summary>
        /// Headers use their position as id and card rows a hash of number plus expiration. That
        /// hash is the same value GetPositionForId and OnBindViewHolder compute, so a row keeps its
        /// id while it is dragged to another position.
        /// </summary>
        public override long GetItemId(int position)
        {
            // With no items, ItemCount still reports one placeholder row, so position 0 is asked
            // for here and must not index the list.
            if (!_items.Any())
                return NoneType;

            if (_items[position].IsHeader)
                return position;

            return (_items[position].Model.CardNumber + _items[position].Model.CardExpiration).GetHashCode();
        }

        /// <summary>
        /// Rebuilds the list from scratch. For example, cards A (ordinal 2, primary), B (ordinal 0)
        /// and C (ordinal 1, MarkDeleted) give [default header, A, other header, B]. Only the first
        /// primary card in ordinal order goes into the default section; any further cards flagged
        /// primary end up among the others.
        /// </summary>
        public void Update(List<CreditCardModel> items)
        {
            List<CreditCardModel> itemsOrdered = items.Where(c => !c.MarkDeleted).OrderBy(card => card.CardOrdinal).ToList();
            _items = new List<CreditCardItem>();
            CreditCardModel primary = itemsOrdered.FirstOrDefault(c => c.SetPrimary);
            if (primary != null)
            {
                _items.Add(new CreditCardItem { IsHeader = true, PrimaryHeader = true, HeaderTitle = Settings.Views.Profile.DefaultCreditCardTitle.Value });
                _items.Add(new CreditCardItem { Model = primary });
                // Removed so the primary card is not listed a second time under the other header.
                itemsOrdered.Remove(primary);
            }

            // The other header is added only when at least one card is left, so an empty section
            // gets no title.
            if (itemsOrdered.Count() > 0)
            {
                _items.Add(new CreditCardItem { IsHeader = true, HeaderTitle = Settings.Views.Profile.OtherCreditCardsTitle.Value });
                _items.AddRange((itemsOrdered.Select(c => new CreditCardItem { Model = c })).ToList());
            }
            // Rebinds everything, since positions and ids may all have changed.
            NotifyDataSetChanged();
        }

        /// <summary>
        /// Counts the distinct IsHeader values, not the header rows. A list with headers and cards
        /// gives 2, a list with only one kind gives 1, and an empty list gives 0.
        /// </summary>
        public int HeadersCount()
        {
            return _items.GroupBy(i => i.IsHeader).Count();
        }

        public override RecyclerView.ViewHolder OnCreateViewHolder(ViewGroup parent, int viewType)
        {
            LayoutInflater inflater = LayoutInflater.FromContext(_context);
            CreditCardHolder holder;

            switch (viewType)
            {
                case HeaderType:
                    //Setup view
                    View headerView = inflater.Inflate(Resource.Layout.credit_card_header_item, parent, false);

                    //Setup holder
                    return new CreditCardHeaderHolder(headerView);

                case RowType:
                    //Setup view
                    View rowView = inflater.Inflate(Resource.Layout.credit_card_row_item, parent, false);

                    //Setup Holder
                    holder = new CreditCardHolder(this, rowView);

                    //Setup events
                    if (_canEdit)
                    {
                        // A long press starts a drag only in edit mode; without canEdit, rows are
                        // never wired for dragging.
                        rowView.SetOnLongClickListener(holder);
                        holder.ButtonRemove.Click += (sender, args) =>
                        {
                            // Reads the holder's position at click time because holders are reused
                            // for other rows. NoPosition is skipped when the position is not
                            // currently known, such as right after a data change.
                            var position = holder.AdapterPosition;
                            if (position != RecyclerView.NoPosition)
                                OnRemove(_items[position]);
                        };
                    }

                    return holder;
                // NoneType falls here and shows the placeholder row used when the list is empty.
                default:
                    //Setup view
                    View noneView = inflater.Inflate(Resource.Layout.none_row, parent, false);

                    //Setup holder
                    return new NoneHolder(noneView);
            }




        }
        public override void OnBindViewHolder(RecyclerView.ViewHolder viewHolder, int position)
        {
            // The placeholder row has no data to bind.
            if (!_items.Any())
                return;

            CreditCardItem rowData = _items[position];
            int type = GetItemViewType(position);

            switch (type)
            {
                case HeaderType:
                    CreditCardHeaderHolder cardHeaderHolder = (CreditCardHeaderHolder)viewHolder;

                    //Setup data
                    cardHeaderHolder.Title.Text = rowData.HeaderTitle;
                    cardHeaderHolder.Select.Visibility = _canEdit && rowData.PrimaryHeader ? ViewStates.Visible : ViewStates.Gone;
                    // Only the default section's header gets the select label and click listener,
                    // and only in edit mode.
                    if (_canEdit && rowData.PrimaryHeader) { cardHeaderHolder.Select.SetOnClickListener(this); }
                    break;

                case RowType:
                    CreditCardHolder holder = (CreditCardHolder)(viewHolder);

                    //Data
                    holder.CardNumber.Text = rowData.Model.CardNumber;
                    // Expiration is split at the slash; for example "09/27" gives month "09" and
                    // year "27".
                    holder.ExpirationMonth.Text = rowData.Model.CardExpiration.Split('/')[0];
                    holder.ExpirationYear.Text = rowData.Model.CardExpiration.Split('/')[1];

                    holder.ButtonRemove.Visibility = _canEdit ? ViewStates.Visible : ViewStates.Gone;
                    break;
            }

            // The row being dragged is made Invisible rather than Gone, so it keeps its space in
            // the layout. The comparison uses the same hash as GetItemId, and headers are always
            // shown.
            viewHolder.ItemView.Visibility = rowData.IsHeader ? ViewStates.Visible : GetDraggingId() == (rowData.Model.CardNumber + rowData.Model.CardExpiration).GetHashCode() ? ViewStates.Invisible : ViewStates.Visible;
            viewHolder.ItemView.PostInvalidate();
        }
        /// <summary>
        /// Linear scan for the card hash from GetItemId; header ids are never matched, and NoneType
        /// (-1) is returned when no card has the id. Two cards with the same number and expiration
        /// share an id, and the first one wins.
        /// </summary>
        public override int GetPositionForId(long id)
        {
            for (int index = 0; index < _items.Count; index++)
            {
                CreditCardItem item = _items[index];

                if (!item.IsHeader && (item.Model.CardNumber + item.Model.CardExpiration).GetHashCode() == id)
                {
                    return index;
                }
            }
            return NoneType;
        }

        /// <summary>
        /// Refuses every move when editing is off or the target is a header; otherwise it swaps the
        /// two entries in _items at once and returns true. For [header, A, header, B, C], moving 3
        /// to 4 gives [header, A, header, C, B], while moving to 2 is refused. A move across a
        /// header is allowed, so a card can swap into the default section.
        /// </summary>
        public override bool CanMove(int fromPosition, int toPosition)
        {
            if (!_canEdit) { return false; }
            //determine if ok to move
            CreditCardItem item = _items[toPosition];
            if (item.IsHeader) { return false; }

            //carry out move
            _items[toPosition] = _items[fromPosition];
            _items[fromPosition] = item;

            return true;
        }

        /// <summary>
        /// Publishes the whole _items list, headers included, in its current order; subscribers
        /// receive the adapter's own list object.
        /// </summary>
        public override void OnDrop()
        {
            ReorderHappened(this, _items);
        }

        public override int ItemCount
        {
            get
            {
                // Reports one row when empty so the placeholder is shown.
                return _items.Any() ? _items.Count() : 1;
            }
        }

        public override int GetItemViewType(int position)
        {
            if (!_items.Any())
                return NoneType;

            if (_items[position].IsHeader)
                return HeaderType;

            return RowType;
        }

        /// <summary>
        /// Registered only on the default header's select label, so a click here means that label
        /// was tapped.
        /// </summary>
        public void OnClick(View v)
        {
            OnSelect();
        }

        /// <summary>
        /// Row holder for a card. Captions and fonts are applied once at creation, while card
        /// values are filled in by OnBindViewHolder.
        /// </summary>
        public class CreditCardHolder : DragViewHolder, View.IOnLongClickListener
        {
            private static AppSettings Settings = AndroidApp.Settings;
            public View Container { get; set; }
            public TextView CardNumberTitle { get; set; }
            public TextView CardNumber { get; set; }
            public TextView ExpirationMonthTitle { get; set; }
            public TextView ExpirationMonth { get; set; }
            public TextView ExpirationYearTitle { get; set; }
            public TextView ExpirationYear { get; set; }
            public ImageButton ButtonRemove { get; set; }

            public CreditCardHolder(DragSortAdapter a, View v) : base(a, v)
            {
                Container = v;
                CardNumberTitle = v.FindViewById<TextView>(Resource.Id.cardNumberTitle);
                ExpirationMonthTitle = v.FindViewById<TextView>(Resource.Id.expirationMonthTitle);
                ExpirationYearTitle = v.FindViewById<TextView>(Resource.Id.expirationYearTitle);
                CardNumber = v.FindViewById<TextView>(Resource.Id.cardNumber);
                ExpirationMonth = v.FindViewById<TextView>(Resource.Id.expirationMonth);
                ExpirationYear = v.FindViewById<TextView>(Resource.Id.expirationYear);
                ButtonRemove = v.FindViewById<ImageButton>(Resource.Id.removeSearchEntry);

                // The remove button is null-checked here, while the text views below are styled
                // without a check.
                if (ButtonRemove != null)
                {
                    ButtonRemove.SetImageBitmap(Settings.Views.General.InputFields.BinIcon.Bitmap());
                }

                CardNumberTitle.SetFrameworkLabelAttributes(Settings.Views.Profile.CreditCardNumberCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ExpirationMonthTitle.SetFrameworkLabelAttributes(Settings.Views.Profile.CreditCardExpiryMonthCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ExpirationYearTitle.SetFrameworkLabelAttributes(Settings.Views.Profile.CreditCardExpiryYearCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                CardNumber.SetFrameworkLabelAttributes("", Settings.Views.General.TableAppearance.TableEntryTextFontSemibold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ExpirationMonth.SetFrameworkLabelAttributes("", Settings.Views.General.TableAppearance.TableEntryTextFontSemibold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ExpirationYear.SetFrameworkLabelAttributes("", Settings.Views.General.TableAppearance.TableEntryTextFontSemibold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
            }

            public bool OnLongClick(View v)
            {
                // Hands the drag to the base DragViewHolder; returning true consumes the long
                // press.
                StartDrag();
                return true;
            }
        }

        /// <summary>
        /// Header holder whose Select label shows the choose-default caption; OnBindViewHolder
        /// shows or hides it for each header.
        /// </summary>
        public class CreditCardHeaderHolder : RecyclerView.ViewHolder
        {
            private static AppSettings Settings = AndroidApp.Settings;
            public View Container { get; set; }
            public TextView Title { get; set; }
            public TextView Select { get; set; }

            public CreditCardHeaderHolder(View v) : base(v)
            {
                Container = v;
                Title = v.FindViewById<TextView>(Resource.Id.title);
                Select = v.FindViewById<TextView>(Resource.Id.right);

                Title.SetFrameworkLabelAttributes("", Settings.Views.General.MainSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);
                Select.SetFrameworkLabelAttributes(Settings.Views.Profile.SelectDefaultCreditCardButtonCaption.Value, Settings.Views.General.MainSubtitleFont, Settings.Views.General.PrimaryColor);
            }

            public bool OnLongClick(View v)
            {
                return true;
            }
        }

        /// <summary>
        /// Holder for the single placeholder row shown when there are no cards.
        /// </summary>
        public class NoneHolder : RecyclerView.ViewHolder
        {
            private static AppSettings Settings = AndroidApp.Settings;
            public View Container { get; set; }
            public TextView None { get; set; }
            public NoneHolder(View v) : base(v)
            {
                Container = v;
                None = v.FindViewById<TextView>(Resource.Id.txtNone);

                None.SetFrameworkLabelAttributes("---------------------", Settings.Views.General.MainSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);
            }

            public bool OnLongClick(View v)
            {
                return true;
            }
        }
    }

    /// <summary>
    /// Model per row.
    /// </summary>
    public class CreditCardItem
    {
        /// <summary>
        /// Header entries carry HeaderTitle and leave Model null, while card entries carry Model,
        /// so code that reads Model checks IsHeader first.
        /// </summary>
        public bool IsHeader { get; set; }
        public bool PrimaryHeader { get; set; }
        public string HeaderTitle { get; set; }
        public CreditCardModel Model { get; set; }
    }
}
