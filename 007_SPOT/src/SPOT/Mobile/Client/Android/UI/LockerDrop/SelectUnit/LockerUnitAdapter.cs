/*
 * Feeds the locker unit rows to a RecyclerView and keeps one selection among the units currently
 * shown. Update swaps in a new list and redraws every row. A row tap marks only that unit as
 * selected, redraws, and then calls the action given to the constructor. The checked and unchecked
 * icons are tinted once at construction and reused for every row.
 */
using System;
using System.Collections.Generic;
using Android.Graphics;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit.Models;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit
{
    public class LockerUnitAdapter : RecyclerView.Adapter
    {
        private Action<LockerUnitViewModel> _onSelectAction;
        private List<LockerUnitViewModel> _items;
        private Bitmap _uncheckedIcon;
        private Bitmap _checkedIcon;
        private AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Zero until the first Update, since _items starts out null.
        /// </summary>
        public override int ItemCount => _items?.Count ?? 0;

        public LockerUnitAdapter(Action<LockerUnitViewModel> onSelectAction)
        {
            _onSelectAction = onSelectAction;
            // Both icons are tinted once here and shared by every bound row.
            _uncheckedIcon = Settings.Views.LockerDropOff.LockerBankUncheckedIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color());
            _checkedIcon = Settings.Views.LockerDropOff.LockerBankCheckedIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color());
        }

        public void Update(List<LockerUnitViewModel> items)
        {
            _items = items;
            // Every row is redrawn, because the new list may differ from the old one in length and
            // order.
            NotifyDataSetChanged();
        }

        public override RecyclerView.ViewHolder OnCreateViewHolder(ViewGroup parent, int viewType)
        {
            var itemView = LayoutInflater.From(parent.Context).Inflate(Resource.Layout.locker_select_unit_row_layout, parent, false);
            var holder = new LockerUnitViewModelViewHolder(itemView);
            holder.ItemView.Click += (s, e) =>
            {
                // The position is read at click time because a holder is reused for different
                // rows. NoPosition means the row is being removed or is not laid out yet, so the
                // tap is ignored.
                var position = holder.AdapterPosition;
                if (position != RecyclerView.NoPosition)
                    ItemView_Click(_items[position]);
            };
            return holder;
        }

        public override void OnBindViewHolder(RecyclerView.ViewHolder viewHolder, int position)
        {
            var item = _items[position];
            if (viewHolder is LockerUnitViewModelViewHolder holder)
            {
                // Both branches set the icon and the background, so a recycled row never keeps the
                // previous row's selection look.
                if (item.Selected)
                {
                    holder.SelectedPin.SetImageBitmap(_checkedIcon);
                    holder.Container.SetBackgroundResource(Resource.Color.locker_unit_checked_background_color);
                }
                else
                {
                    holder.SelectedPin.SetImageBitmap(_uncheckedIcon);
                    holder.Container.SetBackgroundResource(Resource.Color.locker_unit_unchecked_background_color);
                }

                holder.Name.Text = item.Unit.LocalNodeKey;
            }
        }

        private void ItemView_Click(LockerUnitViewModel item)
        {
            foreach (var i in _items)
            {
                // Only units in the current list are touched; a unit ends up selected when its ID
                // equals the tapped unit's ID.
                i.Selected = i.Unit.ID == item.Unit.ID;
            }
            NotifyDataSetChanged();
            // The callback runs after the flags are updated and the redraw is requested, so the
            // fragment sees the new selection state.
            _onSelectAction?.Invoke(item);
        }

        public class LockerUnitViewModelViewHolder : RecyclerView.ViewHolder
        {
            public View Container { get; set; }
            public TextView Name { get; set; }
            public ImageView SelectedPin { get; set; }

            public LockerUnitViewModelViewHolder(View v) : base(v)
            {
                // The row root also serves as the container whose background shows selection.
                Container = v;
                Name = v.FindViewById<TextView>(Resource.Id.tvName);
                SelectedPin = v.FindViewById<ImageView>(Resource.Id.iv_selected_pin);
            }
        }
    }
}
