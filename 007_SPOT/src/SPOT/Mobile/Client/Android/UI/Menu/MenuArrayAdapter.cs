/*
 * Binds a list of menu items to an Android list view, drawing each visible item as a table row
 * with a tinted icon and a caption styled from app settings. Hidden items are filtered out on
 * every Count and indexer call, so positions count only visible entries. Rows alternate two
 * gradient backgrounds by position parity, and this is reported as two view types so the list
 * recycles rows within the same type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Graphics;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Menu
{
    public class MenuArrayAdapter : BaseAdapter<MenuItem>
    {
        /// <summary>
        /// Odd is 0 and Even is 1; these values are what GetItemViewType returns and why
        /// ViewTypeCount is 2.
        /// </summary>
        private enum ViewTypeEnum
        {
            Odd,
            Even
        }

        private static AppSettings Settings => AndroidApp.Settings;

        private IList<MenuItem> _items;
        private Context _context;

        /// <summary>
        /// Runtime constructor for wrapping an existing Java object; it leaves _items and _context
        /// unset.
        /// </summary>
        public MenuArrayAdapter(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public MenuArrayAdapter(Context context, IList<MenuItem> items)
        {
            _context = context;
            _items = items;
        }

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            var viewType = GetItemViewType(position);
            var view = convertView;
            var inflater = LayoutInflater.FromContext(_context);

            // A recycled convertView is reused as is, so every later step must reset the
            // background, icon and caption, or the row would keep the previous item's look.
            if (view == null)
            {
                view = inflater.Inflate(Resource.Layout.TableEntryView, parent, false);
            }

            view.FindViewById<LinearLayout>(Resource.Id.Table_Background)
                .Background = ResourceHelpers.GetTableEntryBackground(viewType == (int) ViewTypeEnum.Even,
                                                                      Settings.Views.General.TableAppearance
                                                                              .TableEntryEvenBackgroundGradientColor1,
                                                                      Settings.Views.General.TableAppearance
                                                                              .TableEntryEvenBackgroundGradientColor2,
                                                                      Settings.Views.General.TableAppearance
                                                                              .TableEntryOddBackgroundGradientColor1,
                                                                      Settings.Views.General.TableAppearance
                                                                              .TableEntryOddBackgroundGradientColor2);

            var icon = view.FindViewById<ImageView>(Resource.Id.TableEntry_Icon);
            var text = view.FindViewById<TextView>(Resource.Id.TableEntry_Header);

            // Indexes the filtered list, so position 2 is the third visible item, not the third
            // stored item.
            var item = this[position];

            icon.SetImageBitmap(item.Icon);
            icon.SetColorFilter(Settings.Views.Menu.MenuItemIconColor.Color(), PorterDuff.Mode.SrcIn);

            ResourceHelpers.SetFrameworkLabelAttributes(text, item.Text, Settings.Views.Menu.MenuItemCaptionFont,
                                                        Settings.Views.Menu.MenuItemCaptionColor);

            return view;
        }

        public override long GetItemId(int position)
        {
            return position;
        }

        public override int GetItemViewType(int position)
        {
            // Position 0 gives Odd and position 1 gives Even, so the first row uses the odd
            // colours.
            return position % 2 != 0 ? (int) ViewTypeEnum.Even : (int) ViewTypeEnum.Odd;
        }

        public override int ViewTypeCount => 2;
        public override int Count => GetItems().Count;
        public override MenuItem this[int position] => GetItems()[position];

        private IList<MenuItem> GetItems()
        {
            // Builds a new list on each call, so changing an item's Visible flag changes Count and
            // indexing at once.
            return _items.Where(r => r.Visible).ToJavaList();
        }
    }
}
