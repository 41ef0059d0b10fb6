/*
 * Feeds a list view with stores grouped under section headers by flattening the group containers
 * into one list of headers and store rows. RecollectItems rebuilds that flat list whenever
 * NotifyDataSetChanged runs, which keeps Update, Count, the ids and the views in step with the
 * latest groups. GetView sends header positions to GetGroupView and store positions to
 * GetChildView. GetChildView reuses rows through the nested ViewHolder and rebinds each row's
 * action buttons to the current store's Action callback.
 */
using System;
using System.Collections.Generic;
using Android.Content;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.UI.Stores.Model;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Common.Extensions;

namespace SPOT.Mobile.Client.Android.UI.Stores.Adapter
{
    public class StoresAdapter : BaseAdapter
    {
        readonly Context _context;
        private static AppSettings Settings => AndroidApp.Settings;


        /// <summary>
        /// The source groups as supplied by the caller. GetGroupView and the last-row check index
        /// into this list directly.
        /// </summary>
        private List<ListRowContainer> _stores;
        /// <summary>
        /// The flattened rows: each non-empty group contributes its container as a header, followed
        /// by its entries, in order.
        /// </summary>
        private List<IListRowItem> _ListItems;

        public StoresAdapter(Context context, List<ListRowContainer> stores)
        {
            _context = context;
            _stores = stores;
            InitializeList();
        }
        /// <summary>
        /// Runtime constructor for an existing Java peer. It does not call InitializeList, so the
        /// flattened list is not built.
        /// </summary>
        public StoresAdapter(IntPtr javaReference, JniHandleOwnership transfer) : base(javaReference, transfer) { }

        /// <summary>
        /// The overridden NotifyDataSetChanged rebuilds the flat list from the new groups before
        /// the view redraws.
        /// </summary>
        public void Update(List<ListRowContainer> stores)
        {
            _stores = stores;
            NotifyDataSetChanged();
        }

        void InitializeList()
        {
            _ListItems = new List<IListRowItem>();
            RecollectItems();
        }

        /// <summary>
        /// Groups with no entries are dropped entirely, header included. Example: A with 2 stores,
        /// B with none and C with 1 give [A, a1, a2, C, c1], so Count is 5.
        /// </summary>
        void RecollectItems()
        {
            _ListItems.Clear();
            foreach (ListRowContainer store in _stores)
            {
                if (store.StoreEntries.Count > 0)
                {
                    _ListItems.Add(store);
                    foreach (ListRowItem storeEntry in store.StoreEntries)
                    {
                        _ListItems.Add(storeEntry);
                    }
                }
            }
        }

        public override int Count => _ListItems.Count;

        /// <summary>
        /// Headers report their StoreGroupId; store rows report their flat position.
        /// </summary>
        public override long GetItemId(int position)
        {
            if (_ListItems[position].isHeader)
            {
                return (_ListItems[position] as ListRowContainer).StoreGroupId;
            }
            return position;
        }

        /// <summary>
        /// The rebuild must come before the base call, because the base notification makes the list
        /// view query Count and GetView, and both read _ListItems.
        /// </summary>
        public override void NotifyDataSetChanged()
        {
            RecollectItems();
            base.NotifyDataSetChanged();
        }

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            // Headers are passed by their StoreGroupId, which GetGroupView then uses as an index
            // into _stores.
            if (_ListItems[position].isHeader)
            {
                return GetGroupView((_ListItems[position] as ListRowContainer).StoreGroupId, convertView, parent);
            }
            else
            {
                // A store row finds its group by walking back to the nearest header. Example: in
                // [A, a1, a2, C, c1], position 4 checks c1, then C, and takes C's StoreGroupId.
                // The value stays 0 if no header is found.
                var storeGroupId = 0;
                for (int i = position; i >= 0; i--)
                {
                    if (_ListItems[i].isHeader)
                    {
                        storeGroupId = (_ListItems[i] as ListRowContainer).StoreGroupId;
                        break;
                    }

                }
                return GetChildView(position, storeGroupId, convertView, parent);
            }

        }

        public override Java.Lang.Object GetItem(int position)
        {
            // The cast needs every row object to be a Java.Lang.Object; any other IListRowItem
            // throws InvalidCastException.
            return (Java.Lang.Object)_ListItems[position];
        }

        /// <summary>
        /// Reuses convertView only when its Tag is a ViewHolder; GetGroupView sets no Tag on header
        /// views. A null or header view leads to inflating a new store row with a fresh holder
        /// attached.
        /// </summary>
        public View GetChildView(int position, int groupPosition, View convertView, ViewGroup parent)
        {
            ViewHolder holder;
            if (convertView?.Tag is ViewHolder)
            {
                holder = (ViewHolder)convertView.Tag;
            }
            else
            {
                convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.share_entry, parent, false);

                holder = CreateViewHolder(convertView);
                convertView.Tag = holder;
            }

            // The second value stored here is the group id that GetView found, not an index.
            holder.ChildPosition = position;
            holder.GroupPosition = groupPosition;

            convertView = SetupChildView(position, groupPosition, convertView, parent, holder);

            return convertView;
        }

        /// <summary>
        /// The street address gates everything; without it the result is empty. Example: street "5
        /// Elm Rd" with zip "10001" and no city or state gives "5 Elm Rd, 10001"; adding state "NY"
        /// gives "5 Elm Rd, NY 10001".
        /// </summary>
        private string FormatAddress(ListRowItem data)
        {
            string address = string.Empty;
            bool hasStateZip = false;

            if (!string.IsNullOrEmpty(data.Address))
            {
                address += data.Address;
                if (!string.IsNullOrEmpty(data.City))
                {
                    hasStateZip = true;
                    address += ", " + data.City;
                }
                if (!string.IsNullOrEmpty(data.State))
                {
                    hasStateZip = true;
                    address += ", " + data.State;
                }
                if (!string.IsNullOrEmpty(data.Zip))
                {
                    if (hasStateZip)
                        address += " ";
                    else
                        address += ", ";
                    address += data.Zip;
                }
            }
            return address;
        }
        /// <summary>
        /// Fills a store row from the flat-list entry at childPosition. The cast holds because
        /// GetView sends only non-header positions here.
        /// </summary>
        public View SetupChildView(int childPosition, int groupPosition, View contentView, ViewGroup parent, ViewHolder holder)
        {

            var data = (ListRowItem)_ListItems[childPosition];

            holder.StoreName.Text = data.Name;
            // A Mile of 0 hides the label. Otherwise the 0.# format shows at most one decimal, so
            // 12.34 becomes "12.3 Miles".
            holder.StoreMile.Visibility = data.Mile == 0 ? ViewStates.Gone : ViewStates.Visible;

            holder.StoreMile.Text = $"{data.Mile:0.#} Miles";
            holder.StoreName.SetTextColor(data.TitleColor);

            holder.StoreContact.ShowIfTextExist(data.Contact);
            holder.StoreAddress.ShowIfTextExist(FormatAddress(data));
            holder.StorePhone.ShowIfTextExist(data.Phone);

            holder.MapPinImage.SetImageBitmap(data.MapPinImage);

            // The caption is set either way. Without HoursToday the button turns Invisible and
            // keeps its layout space.
            if (!String.IsNullOrEmpty(data.HoursToday))
            {
                holder.StoreHoursButton.Text = Settings.Views.Stores.TableEntryHoursButtonCaption.Value;
                holder.StoreHoursButton.Visibility = ViewStates.Visible;
            }
            else
            {
                holder.StoreHoursButton.Text = Settings.Views.Stores.TableEntryHoursButtonCaption.Value;
                holder.StoreHoursButton.Visibility = ViewStates.Invisible;
            }

            // The call button shows only when NumericOnly leaves some characters in the phone.
            if (!String.IsNullOrEmpty(data.Phone.NumericOnly()))
            {
                holder.CallNowButton.Visibility = ViewStates.Visible;
            }
            else
            {
                holder.CallNowButton.Visibility = ViewStates.Invisible;
            }

            // The handlers from the store this recycled row showed before are removed first.
            // Without this, a tap would also fire the previous store's action.
            holder.StoreHoursButton.Click -= holder.StoreHoursClick;
            holder.CallNowButton.Click -= holder.CallNowClick;
            holder.DirectionsButton.Click -= holder.DirectionsClick;
            // Each button reports the same store with its own code: 1 for hours, 2 for call, 3 for
            // directions. The handlers read data.Action at tap time, and a null Action is skipped.
            holder.StoreHoursClick = (sender, eventArgs) =>
            {
                var evenh = data.Action;
                evenh?.Invoke(data, 1);
            };
            holder.CallNowClick = (sender, eventArgs) =>
            {
                var evenh = data.Action;
                evenh?.Invoke(data, 2);
            };
            holder.DirectionsClick = (sender, eventArgs) =>
            {
                var evenh = data.Action;
                evenh?.Invoke(data, 3);
            };
            holder.StoreHoursButton.Click += holder.StoreHoursClick;
            holder.CallNowButton.Click += holder.CallNowClick;
            holder.DirectionsButton.Click += holder.DirectionsClick;

            // The parity uses the flat position, so headers count in the even/odd alternation.
            contentView.Background = ResourceHelpers.GetTableEntryBackground(childPosition % 2 != 0,
                                                                                 Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
                                                                                 Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);
            // True only when groupPosition equals the last index of _stores and childPosition
            // equals that group's last entry index. Both values are compared exactly as passed in.
            bool isLastItem = (_stores.Count - 1) == groupPosition &&
                            _stores[groupPosition].StoreEntries.Count - 1 == childPosition;
            holder.Divider.Visibility = (isLastItem) ? ViewStates.Gone : ViewStates.Visible;
            return contentView;
        }

        protected ViewHolder CreateViewHolder(View view)
        {
            return new ViewHolder(view);
        }

        /// <summary>
        /// Holds one store row's controls, styled once from settings, plus the click handlers
        /// currently attached, so SetupChildView can detach them when the row is reused.
        /// </summary>
        public class ViewHolder : Java.Lang.Object
        {
            private static AppSettings Settings => AndroidApp.Settings;
            public TextView StoreName { get; set; }
            public TextView StoreMile { get; set; }
            public TextView StoreContact { get; set; }
            public TextView StoreAddress { get; set; }
            public TextView StorePhone { get; set; }
            public ImageView MapPinImage { get; set; }

            public SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button StoreHoursButton { get; set; }
            public SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button CallNowButton { get; set; }
            public SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button DirectionsButton { get; set; }

            /// <summary>
            /// The last handlers attached to the three buttons, kept so they can be removed.
            /// </summary>
            public EventHandler StoreHoursClick { get; set; }
            public EventHandler CallNowClick { get; set; }
            public EventHandler DirectionsClick { get; set; }

            public View Divider { get; set; }

            public int ChildPosition { get; set; }
            public int GroupPosition { get; set; }

            public ViewHolder(View view)
            {

                StoreName = view.FindViewById<TextView>(Resource.Id.StoreName);
                StoreMile = view.FindViewById<TextView>(Resource.Id.storeMiles);
                StoreContact = view.FindViewById<TextView>(Resource.Id.StoreContact);
                StoreAddress = view.FindViewById<TextView>(Resource.Id.StoreAddress);
                StorePhone = view.FindViewById<TextView>(Resource.Id.StorePhone);

                MapPinImage = view.FindViewById<ImageView>(Resource.Id.mapPin);

                StoreHoursButton = view.FindViewById<SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button>(Resource.Id.storeHoursButton);
                CallNowButton = view.FindViewById<SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button>(Resource.Id.callNowButton);
                DirectionsButton = view.FindViewById<SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button>(Resource.Id.directionsButton);

                Divider = view.FindViewById(Resource.Id.divider);

                ResourceHelpers.SetFrameworkLabelAttributes(StoreName, string.Empty, Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(StoreMile, string.Empty, Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(StoreContact, string.Empty, Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(StoreAddress, string.Empty, Settings.Views.General.TableAppearance.TableSubTextFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(StorePhone, string.Empty, Settings.Views.General.TableAppearance.TableSubTextFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkButtonAttributes(StoreHoursButton, Settings.Views.Stores.TableEntryHoursButtonCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, false, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.PrimaryColor);
                ResourceHelpers.SetFrameworkButtonAttributes(CallNowButton, Settings.Views.Stores.TableEntryCallButtonCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, false, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.PrimaryColor);
                ResourceHelpers.SetFrameworkButtonAttributes(DirectionsButton, Settings.Views.Stores.TableEntryDirectionsButtonCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, false, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.PrimaryColor);
            }
        }

        /// <summary>
        /// Always inflates a new header view. The groupPosition argument is used as an index into
        /// _stores for both the caption text and its color.
        /// </summary>
        public View GetGroupView(int groupPosition, View convertView, ViewGroup parent)
        {
            convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.list_header_title, parent, false);
            convertView.SetBackgroundColor(Settings.Views.General.TableAppearance.TableHeaderBackgroundColor.Color());
            var caption = convertView.FindViewById<TextView>(Resource.Id.text1);
            ResourceHelpers.SetFrameworkLabelAttributes(caption, GetGroupName(groupPosition), Settings.Views.General.TableAppearance.TableHeaderFontBold, Settings.Views.General.TableAppearance.TableHeaderCaptionColor1);
            // A non-empty group takes its caption color from its first store's TitleColor,
            // replacing the configured header caption color.
            if (_stores[groupPosition].StoreEntries.Count > 0)
            caption.SetTextColor(_stores[groupPosition].StoreEntries[0].TitleColor);
            // This is so GroupPosition isn't selectable
            convertView.Focusable = true;

            return convertView;
        }

        private string GetGroupName(int groupPosition)
        {
            return _stores[groupPosition].StoreGroupName;
        }

        /// <summary>
        /// False, so the list view does not rely on GetItemId to match rows across data changes.
        /// </summary>
        public override bool HasStableIds => false;
    }
}
