/*
 * Fills a RecyclerView with locker bank rows taken from a list of view models. Update swaps in the
 * list and redraws every row. OnCreateViewHolder inflates a row once, styles the labels and icons
 * that are the same for every row, and wires the row, direction and expand clicks. Each click
 * looks up its item by the holder's current position. OnBindViewHolder then writes the item's data
 * into the row: text, selection and expansion state, distance and border colours. The expand click
 * keeps at most one row expanded, and the adapter never changes Selected itself.
 */
using System;
using Android.Content.Res;
using Android.Runtime;
using Android.Text;
using Android.Views;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Support.V7.Widget;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder.Models;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder.Adapter
{
    public class LockerBankAdapter<T>: RecyclerView.Adapter where T : LockerBankViewModel
    {
        private AppSettings Settings { get { return AndroidApp.Settings; } }

        /// <summary>
        /// Callers supply these handlers. They receive the tapped item, and any change to the
        /// selection must come from the caller.
        /// </summary>
        private readonly Action<T> _onClickAction;
        private readonly Action<T> _onDirectionAction;

        /// <summary>
        /// Decoded once when the adapter is built and shared by every row; if it is null, the store
        /// image is hidden on each row.
        /// </summary>
        private readonly Bitmap lockerBankImage = AndroidApp.Settings.Views.LockerDropOff.DefaultLockerBankImage.Bitmap();

        /// <summary>
        /// Null until Update is first called, so ItemCount reports 0.
        /// </summary>
        private JavaList<T> _items;

        public override int ItemCount => _items?.Count ?? 0;

        public LockerBankAdapter(Action<T> clickAction, Action<T> directionActon)
        {
            _onClickAction = clickAction;
            _onDirectionAction = directionActon;
        }

        public void Update(JavaList<T> items)
        {
            // Only the reference is kept, so later edits to the list appear only after another
            // notification.
            _items = items;
            NotifyDataSetChanged();
        }

        public override void OnBindViewHolder(RecyclerView.ViewHolder holder, int position)
        {
            // The cast assumes every holder came from OnCreateViewHolder below.
            var itemHolder = (LockerStoreViewHolder)holder;

            var vm = _items[position];

            itemHolder.Name.Text = vm.Entry.LocalNodeKey;
            // A missing address shows the configured "address undefined" text instead.
            itemHolder.Address.Text = vm.Entry.Address?.ToString() ?? Settings.Views.General.AlertsErrors.AddressUndefinedError.Value;

            // For example, 3 available lockers and the title "Lockers" give "3 Lockers".
            itemHolder.Lockers.Text = string.Format("{0} {1}", vm.LockersCount, Settings.Views.LockerDropOff.LockerBankLockersTitle.Value);

            itemHolder.Status.Text = Settings.Views.LockerDropOff.LockerBankPrivateTitle.Value ?? "";

            // The checked icon is tinted with text colour 1, the unchecked icon with colour 2.
            itemHolder.CheckedImg.SetImageBitmap(vm.Selected
                ? Settings.Views.LockerDropOff.LockerBankCheckedIcon.BitmapWithTint(
                    Settings.Views.General.TableAppearance.TableEntryTextColor1.Color())
                : Settings.Views.LockerDropOff.LockerBankUncheckedIcon.BitmapWithTint(
                    Settings.Views.General.TableAppearance.TableEntryTextColor2.Color()));
            
            itemHolder.ExpandedImg.Visibility = vm.CanExpanded ? ViewStates.Visible : ViewStates.Gone;
            itemHolder.ExpandedImg.SetImageBitmap(vm.Expanded
                ? Settings.Views.General.CollapseButtonIcon.BitmapWithTint(
                    Settings.Views.General.TableAppearance.TableEntryTextColor2.Color())
                : Settings.Views.General.ExpandButtonIcon.BitmapWithTint(
                    Settings.Views.General.TableAppearance.TableEntryTextColor2.Color()));
            
            itemHolder.Description.Visibility = vm.Expanded ? ViewStates.Visible : ViewStates.Gone;
            // The instruction text is built on every bind, even when the row is collapsed and the
            // description is hidden.
            ISpanned htmlStr = LockerBankViewModel.GetInstructions(vm.Entry, itemHolder.Description.Context.Assets);
            itemHolder.Description.SetText(htmlStr, TextView.BufferType.Spannable);
            // Holders are reused, so the height is reset on every bind: wrap content when
            // expanded, otherwise the fixed collapsed dimension.
            itemHolder.ItemView.LayoutParameters.Height = vm.Expanded ? ViewGroup.LayoutParams.WrapContent : itemHolder.ItemView.Resources.GetDimensionPixelSize(Resource.Dimension.adapter_locker_bank_height_unexpand);

            if (lockerBankImage != null)
            {
                itemHolder.StoreImage.SetImageBitmap(lockerBankImage);
                itemHolder.StoreImage.Visibility = ViewStates.Visible;
            }
            else
            {
                itemHolder.StoreImage.Visibility = ViewStates.Gone;
            }

            // A distance of zero or less counts as unknown and leaves the field blank. The "0.0"
            // format rounds to one decimal place, so 2.46 shows as "2.5 Miles".
            if (vm.Entry.Distance > 0)
            {
                var miles = FormatHelper.MetersToMiles(vm.Entry.Distance);
                itemHolder.Distance.Text = string.Format("{0:0.0} Miles", miles);
            }
            else
            {
                itemHolder.Distance.Text = string.Empty;
            }

            // A new drawable is made on each bind. Selected rows use highlight and border colour
            // 2, other rows colour 1, and the stored values are cast to ARGB ints.
            var drawable = new GradientDrawable();
            drawable.SetColor(new Color((int)(vm.Selected ? Settings.Views.General.TableAppearance.TableEntryHighlightColor2.Value : Settings.Views.General.TableAppearance.TableEntryHighlightColor1.Value)));
            var backgroundBorderSize = itemHolder.Container.Context.Resources.GetDimensionPixelSize(Resource.Dimension.adapter_locker_bank_border_background);
            drawable.SetStroke(backgroundBorderSize,new Color((int)(vm.Selected ? Settings.Views.General.TableAppearance.TableEntryBorderColor2.Value : Settings.Views.General.TableAppearance.TableEntryBorderColor1.Value)));
            itemHolder.Container.Background = drawable;
        }

        public override RecyclerView.ViewHolder OnCreateViewHolder(ViewGroup parent, int viewType)
        {
            var v = LayoutInflater.From(parent.Context).Inflate(Resource.Layout.adapter_locker_store, parent, false);
            var vh = new LockerStoreViewHolder(v);
            // The position is checked because a holder that is detached or waiting for layout
            // reports NoPosition (-1), which would index out of range.
            vh.Container.Click += (s, a) => { if (vh.AdapterPosition != RecyclerView.NoPosition) _onClickAction(_items[vh.AdapterPosition]); };
            vh.DirectionBtn.Click += (s, a) => { if (vh.AdapterPosition != RecyclerView.NoPosition) _onDirectionAction(_items[vh.AdapterPosition]); };
            vh.ExpandedImg.Click += (s, a) =>
            {
                if (vh.AdapterPosition == RecyclerView.NoPosition) return;
                // Tapping an expanded row only collapses it. Otherwise every row is collapsed
                // first, then this one is expanded. For example, if A is expanded and B is tapped,
                // A collapses and B expands; tapping B again leaves no row expanded.
                if (_items[vh.AdapterPosition].Expanded)
                {
                    _items[vh.AdapterPosition].Expanded = false;
                }
                else
                {
                    foreach (var item in _items)
                    {
                        item.Expanded = false;
                    }
                    _items[vh.AdapterPosition].Expanded = true;
                }
                // A whole-list refresh is used because one tap can change two rows.
                NotifyDataSetChanged();
            };

            // These styles do not depend on the item, so they are applied once per holder rather
            // than on every bind. Empty text is passed because the bind fills it in, except for
            // Direction, which keeps its configured title.
            vh.Name.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.TableAppearance.TableEntryTitleFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor1);
            vh.Address.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.TableAppearance.TableEntryTextFontLight,
                Settings.Views.General.TableAppearance.TableEntryTextColor1);
            vh.Lockers.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.TableAppearance.TableEntryTextFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor2);
            vh.Status.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.TableAppearance.TableEntryTextFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor2);
            vh.Direction.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.LockerBankDirectionTitle, Settings.Views.General.TableAppearance.TableEntryTextFontSemibold,
                Settings.Views.General.TableAppearance.TableEntryTextColor1);
            vh.Description.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.TableAppearance.TableEntryTextFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor2);

            // The icons are the same on every row, so they are also tinted and set only once here.
            vh.LockerImg.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankLockersIcon.BitmapWithTint(
                Settings.Views.General.TableAppearance.TableEntryTextColor2.Color()));
            vh.StatusImg.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankPrivateIcon.BitmapWithTint(
                Settings.Views.General.TableAppearance.TableEntryTextColor2.Color()));
            vh.DirectionImg.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankRouteIcon.BitmapWithTint(
                Settings.Views.General.TableAppearance.TableEntryTextColor1.Color()));
            return vh;
        }
    }
}
