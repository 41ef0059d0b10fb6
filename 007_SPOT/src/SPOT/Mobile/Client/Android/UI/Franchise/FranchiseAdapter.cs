/*
 * Binds a list of franchise store view models to list rows, showing each store's distance and
 * either an HTML description or its contact details, with a pin and highlighted name for the
 * selected store. The constructor builds a tinted pin bitmap and a gradient once, and every row
 * reuses them. GetView inflates a fresh row on each call, fills it through a ViewHolder that looks
 * up and styles the child views, and raises SelectAction with the row position on click. SetData
 * swaps the backing list and redraws.
 */
namespace SPOT.Mobile.Client.Android.UI.Franchise
{
    using global::Android.Graphics;
    using global::Android.Graphics.Drawables;
    using global::Android.Runtime;
    using global::Android.Views;
    using global::Android.Widget;
    using Code;
    using Code.Extension;
    using System.Collections.Generic;
    using Core.Common;
    using System; 
    using AppFramework; 
    using AppSettings = AppFramework.AppSettings;
    using AppFramework = SPOT.AppFramework;

    public class FranchiseAdapter : BaseAdapter<FranchiseStoreItemViewModel>
    {
        /// <summary>
        /// Backing list that the rows, Count and the indexer all read; SetData replaces it.
        /// </summary>
        private List<FranchiseStoreItemViewModel> _stores;
        private Bitmap bitmap;
        /// <summary>
        /// Raised with the zero-based position of the clicked row; nothing happens when no handler
        /// is attached.
        /// </summary>
        public event Action<int> SelectAction;
        /// <summary>
        /// Left-to-right gradient between the two even-row colours, built once and given to
        /// odd-position rows at the end of GetView.
        /// </summary>
        private GradientDrawable evenGradient;
        private static AppSettings Settings => AndroidApp.Settings;

        public FranchiseAdapter(List<FranchiseStoreItemViewModel> stores)
        {
            _stores = stores;
            // Check icon tinted with the first table text colour, created once and shared by the
            // pin image of every row.
            bitmap = Settings.Views.RoutePickup.TableEntryCheckedIcon.BitmapWithTint(
                AppFrameworkExtensions.Color(Settings.Views.General.TableAppearance.TableEntryTextColor1));
            evenGradient = new GradientDrawable(
               GradientDrawable.Orientation.LeftRight,
               new int[] { Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1.Value
                   , Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2.Value }
               );
        }

        /// <summary>
        /// Constructor the Xamarin.Android runtime uses when it wraps an existing Java object; it
        /// sets no list, so SetData must supply one before the adapter is used.
        /// </summary>
        public FranchiseAdapter(IntPtr javaReference, JniHandleOwnership transfer) : base(javaReference, transfer)
        {
        }

        public override FranchiseStoreItemViewModel this[int position] => _stores[position];

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            // A new row is inflated on every call and the recycled convertView is not reused, so
            // each row gets its own holder and click handler.
            convertView = LayoutInflater.From(parent.Context).
                Inflate(Resource.Layout.FranchiseEntry, parent, false);
            var holder = new ViewHolder(convertView);
            var item = _stores[position];
            convertView.Background = ResourceHelpers.GetTableEntryBackground(position % 2 == 0,
                Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1,
                Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
                Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1,
                Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);

            if (item.Distance.HasValue)
            {
                holder.StoreMile.Visibility = ViewStates.Visible;
                // The "0.#" format keeps at most one decimal: 1.46 shows as "1.5 Miles" and 2.0 as
                // "2 Miles".
                holder.StoreMile.Text = $"{FormatHelper.MetersToMiles(item.Distance.Value):0.#} Miles";
            }
            else
            {
                holder.StoreMile.Visibility = ViewStates.Gone;
            }
            // A non-empty description replaces the contact block; its entries are joined with <br>
            // and parsed as legacy-mode HTML, so markup in them is rendered.
            if (item.Description != null && item.Description.Length > 0)
            {
                holder.ContactBlock.Visibility = ViewStates.Gone;
                string joinedText = string.Join("<br>", item.Description);
                holder.Description.TextFormatted = global::Android.Text.Html.FromHtml(joinedText, global::Android.Text.FromHtmlOptions.ModeLegacy);
            }
            else
            {
                // Without a description the contact block is shown and filled from Contact,
                // Address and Phone; Address goes through ToString, so it must not be null.
                holder.ContactBlock.Visibility = ViewStates.Visible;
                holder.StoreContact.ShowIfTextExist(item.Contact);
                holder.StoreAddress.ShowIfTextExist(item.Address.ToString());
                holder.StorePhone.ShowIfTextExist(item.Phone);
            }

            holder.MapPinImage.SetImageBitmap(bitmap);

            var pinVisibility = ViewStates.Invisible;
            AppFramework.ColorProperty nameTextColor;
            // The selected store shows the pin and its name in the primary colour; other rows keep
            // the pin's space (Invisible, not Gone) and use the second text colour.
            if (item.Selected)
            {
                pinVisibility = ViewStates.Visible;
                nameTextColor = Settings.Views.General.PrimaryColor;
            }
            else
            {
                pinVisibility = ViewStates.Invisible;
                nameTextColor = Settings.Views.General.TableAppearance.TableEntryTextColor2;
            }

            ResourceHelpers.SetFrameworkLabelAttributes(holder.StoreName, item.StoreName,
            Settings.Views.General.TableAppearance.TableEntryTitleFont,
            nameTextColor);
            holder.MapPinImage.Visibility = pinVisibility;

            convertView.Background = ResourceHelpers.GetTableEntryBackground(position % 2 != 0,
                Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1,
                Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
                Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1,
                Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);

            // Hides the divider under the final row only, for example at position 4 with 5 stores.
            bool isLast = _stores.Count - 1 == position;
            holder.Divider.Visibility = isLast ? ViewStates.Gone : ViewStates.Visible;

            // The handler captures this call's position; because the view is freshly inflated, it
            // holds just this one handler.
            convertView.Click += (sender, args) =>
            {
                SelectAction?.Invoke(position);
            };

            // This last assignment is the background that stays: position 1 gets evenGradient and
            // position 0 gets none, replacing both GetTableEntryBackground results above.
            convertView.Background = position % 2 != 0 ? evenGradient : null;
            return convertView;
        }

        public override long GetItemId(int position)
        {
            // The position doubles as the id, so ids shift when SetData changes the list.
            return position;
        }
        public override int ViewTypeCount => 2;
        public override int Count => _stores.Count;

        /// <summary>
        /// NotifyDataSetChanged makes the list re-read Count and call GetView again for the visible
        /// rows.
        /// </summary>
        public void SetData(List<FranchiseStoreItemViewModel> list)
        {
            _stores = list;
            NotifyDataSetChanged();
        }

        /// <summary>
        /// Finds a row's child views once and gives each text view its font and colour with empty
        /// text; GetView then fills in the text and may override the store name colour.
        /// </summary>
        public class ViewHolder
        {
            public TextView StoreName { get; set; }
            public TextView StoreMile { get; set; }
            public TextView StoreContact { get; set; }
            public TextView StoreAddress { get; set; }
            public TextView StorePhone { get; set; }
            public TextView Description { get; set; }
            public LinearLayout ContactBlock { get; set; }
            public ImageView MapPinImage { get; set; }
            public View Divider { get; set; }

            private static AppSettings Settings => AndroidApp.Settings;
            public ViewHolder(View view)
            {
                StoreName = view.FindViewById<TextView>(Resource.Id.storeName);
                StoreMile = view.FindViewById<TextView>(Resource.Id.storeMile);
                StoreContact = view.FindViewById<TextView>(Resource.Id.storeContact);
                StoreAddress = view.FindViewById<TextView>(Resource.Id.storeAddress);
                StorePhone = view.FindViewById<TextView>(Resource.Id.storePhone);
                Description = view.FindViewById<TextView>(Resource.Id.tvDescription);
                MapPinImage = view.FindViewById<ImageView>(Resource.Id.mapPinImage);
                Divider = view.FindViewById(Resource.Id.divider);
                ContactBlock = view.FindViewById<LinearLayout>(Resource.Id.llcontactblock);

                ResourceHelpers.SetFrameworkLabelAttributes(StoreName, string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTitleFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkLabelAttributes(StoreMile, string.Empty,
                    Settings.Views.General.TableAppearance.TableEntryTitleFont,
                    Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkLabelAttributes(StoreContact, string.Empty,
                    Settings.Views.General.TableAppearance.TableSubTextFontBold,
                     Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkLabelAttributes(StoreAddress, string.Empty,
                    Settings.Views.General.TableAppearance.TableSubTextFont,
                    Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkLabelAttributes(StorePhone, string.Empty,
                    Settings.Views.General.TableAppearance.TableSubTextFont,
                     Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkLabelAttributes(Description, string.Empty,
                    Settings.Views.General.TableAppearance.TableSubTextFont,
                     Settings.Views.General.TableAppearance.TableEntryTextColor2);
            }
        }
    }
}
