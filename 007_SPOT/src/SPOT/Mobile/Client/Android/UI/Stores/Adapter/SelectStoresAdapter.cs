/*
 * Supplies a flat list of stores to a list view, one row per ListRowItem. Each GetView call
 * inflates a fresh row, styles it through the nested ViewHolder, fills it from the store at that
 * position and wires a click that raises SelectAction with the row's position. The map pin appears
 * only on the row matching selectedItemPosition, which this class never changes itself. Update
 * swaps in a new store list and redraws.
 */
using System;
using System.Collections.Generic;
using Android.Content;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Stores.Model;
using SPOT.Mobile.Client.Android.UI.Widget;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Extensions;

namespace SPOT.Mobile.Client.Android.UI.Stores.Adapter
{
    public class SelectStoresAdapter : BaseAdapter<ListRowItem>
    {
        readonly Context _context;
        private static AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Indexed directly by row position. The adapter holds the caller's list reference, and
        /// Update replaces it whole.
        /// </summary>
        List<ListRowItem> _stores;
        /// <summary>
        /// Index of the selected row. It defaults to 0, so the first store counts as selected until
        /// it is set; a negative value means no selection.
        /// </summary>
        public int selectedItemPosition { get; set; }
        /// <summary>
        /// Raised with the position of the tapped row.
        /// </summary>
        public event Action<int> SelectAction;

        public SelectStoresAdapter(Context context, List<ListRowItem> stores)
        {
            _context = context;
            _stores = stores;
        }
        /// <summary>
        /// Constructor used by the Android runtime to wrap an existing Java peer. It leaves
        /// _context and _stores unset.
        /// </summary>
        public SelectStoresAdapter(IntPtr javaReference, JniHandleOwnership transfer) : base(javaReference, transfer) { }
        public void Update(List<ListRowItem> stores)
        {
            _stores = stores;
            // Redraws every row from the new list.
            NotifyDataSetChanged();
        }

        /// <summary>
        /// Returns null for any negative position. A position at or past Count throws from the list
        /// indexer.
        /// </summary>
        public ListRowItem getSelectedStore()
        {
            if (selectedItemPosition > -1)
            {
                return _stores[selectedItemPosition];
            }
            return null;
        }

        public override ListRowItem this[int position] => _stores[position];

        /// <summary>
        /// Looks up the row's controls once and applies the configured fonts, colors and button
        /// captions, so GetView only has to fill in data.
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
                ResourceHelpers.SetFrameworkLabelAttributes(StoreMile, string.Empty, Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(StoreContact, string.Empty, Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(StoreAddress, string.Empty, Settings.Views.General.TableAppearance.TableSubTextFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(StorePhone, string.Empty, Settings.Views.General.TableAppearance.TableSubTextFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkButtonAttributes(StoreHoursButton, Settings.Views.Stores.TableEntryHoursButtonCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, false, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.PrimaryColor);
                ResourceHelpers.SetFrameworkButtonAttributes(CallNowButton, Settings.Views.Stores.TableEntryCallButtonCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, false, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.PrimaryColor);
                ResourceHelpers.SetFrameworkButtonAttributes(DirectionsButton, Settings.Views.Stores.TableEntryDirectionsButtonCaption, Settings.Views.General.TableAppearance.TableSubTextFontBold, false, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.PrimaryColor);
            }
        }
        /// <summary>
        /// Builds one line from the address parts, but only when a street address exists; otherwise
        /// it returns an empty string even if city or zip are set. City and state follow commas.
        /// The zip follows a space if either was added, else a comma. Example: "1 Main St",
        /// "Springfield", "IL", "62701" gives "1 Main St, Springfield, IL 62701"; street and zip
        /// alone give "1 Main St, 62701".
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
        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            // convertView is never reused. Every call inflates a new row and a new holder, so the
            // click handler below is attached to a fresh view each time and handlers never pile
            // up.
            convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.share_entry, parent, false);
            var holder = new ViewHolder(convertView);

            var data = _stores[position];

            // The row's Tag holds the store's CustomerStoreId, not the holder.
            convertView.Tag = data.CustomerStoreId;
            convertView.Background = ResourceHelpers.GetTableEntryBackground(position % 2 == 0,
                                                                             Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
                                                                             Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);
            holder.StoreName.Text = data.Name;
            // A distance of exactly 0 hides the mile label.
            holder.StoreMile.Visibility = data.Mile == 0 ? ViewStates.Gone : ViewStates.Visible;
            
            // The 0.# format keeps at most one decimal: 2.46 becomes "2.5 Miles" and 3.0 becomes
            // "3 Miles".
            holder.StoreMile.Text = $"{data.Mile:0.#} Miles";
            holder.StoreName.SetTextColor(data.TitleColor);

            holder.StoreContact.ShowIfTextExist(data.Contact);
            holder.StoreAddress.ShowIfTextExist(FormatAddress(data));
            holder.StorePhone.ShowIfTextExist(data.Phone);

            holder.MapPinImage.SetImageBitmap(data.MapPinImage);

            // The hours caption is set in both branches; only the visibility depends on HoursToday
            // having text. Invisible keeps the button's layout space.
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

            // Call-button visibility depends on whether the phone still has any characters after
            // NumericOnly.
            if (!String.IsNullOrEmpty(data.Phone.NumericOnly()))
            {
                holder.CallNowButton.Visibility = ViewStates.Visible;
            }
            else
            {
                holder.CallNowButton.Visibility = ViewStates.Invisible;
            }

            // These three assignments run after the checks above, so every row ends with all three
            // action buttons Gone.
            holder.StoreHoursButton.Visibility = ViewStates.Gone;
            holder.CallNowButton.Visibility = ViewStates.Gone;
            holder.DirectionsButton.Visibility = ViewStates.Gone;

            // Only the selected row shows its map pin. Invisible hides the pin on other rows but
            // keeps its layout space.
            holder.MapPinImage.Visibility = position == selectedItemPosition ? ViewStates.Visible : ViewStates.Invisible;

            // This is the background that takes effect, since it replaces the earlier assignment.
            // The parity of position picks between the even and odd gradient pairs.
            convertView.Background = ResourceHelpers.GetTableEntryBackground(position % 2 != 0,
                                                                                 Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
                                                                                 Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);
            // The last row gets no divider.
            bool isLastItem = (_stores.Count - 1) == position;
            holder.Divider.Visibility = (isLastItem) ? ViewStates.Gone : ViewStates.Visible;
            // The lambda captures this call's position, so a tap reports the index the row was
            // built for.
            convertView.Click += (sender, args) => { SelectAction?.Invoke(position); };

            return convertView;
        }

        /// <summary>
        /// Item ids are simply row positions.
        /// </summary>
        public override long GetItemId(int position)
        {
            return position;
        }

        public override int ViewTypeCount => 2;
        /// <summary>
        /// Count reads the current list, so it follows Update.
        /// </summary>
        public override int Count => _stores.Count;
    }
}
