/*
 * Builds the order detail rows by inflating views and adding them straight into a container, not
 * through a list adapter. ManualBuidExpendedViewByAdapter walks each category group, adds its
 * header from GetGroupView, then adds one row per item from GetChildView. The two holder instances
 * are shared, and SetView rebinds them to each newly inflated view, so a holder is only valid for
 * the row being filled. Price text depends on the PriceHidden and HideItemPrices settings and on
 * amounts that equal the exact string "0.00".
 */
using System;
using System.Linq;

using Android.Content;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Menu;
using SPOT.Mobile.Client.Android.UI.OrderDetail.Model;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Adapter
{
    public class OrderDetailAdapter
    {
        /// <summary>
        /// Counts every group in the order, including coupon groups that the build loop may skip.
        /// </summary>
        public int GroupCount => _orderDetail.CategoryGroups.Count;


        private static AppSettings Settings => AndroidApp.Settings;

        private readonly Context _context;

        private Model.OrderDetail _orderDetail;
        /// <summary>
        /// One holder is reused for all item rows; GetChildView rebinds it before each row is
        /// filled.
        /// </summary>
        private ViewHolder holder;
        private DetailViewHolder detailHolder;

        public OrderDetailAdapter(Context context, Model.OrderDetail orderDetail)
        {
            _orderDetail = orderDetail;
            _context = context;
            holder = new ViewHolder();
            detailHolder = new DetailViewHolder();
        }

        /// <summary>
        /// Appends to viewGroup without removing what is already there. Example: a group with 2
        /// items plus a coupon group with 1 item, with PriceHidden on, adds the first header and
        /// its 2 rows, skips the coupon group, and adds 3 views in all.
        /// </summary>
        public void ManualBuidExpendedViewByAdapter(ViewGroup viewGroup)
        {
            for (var i = 0; i < GroupCount; i++)
            {
                if (IsCouponAndCouponIsHidden(i)) continue;

                var view = GetGroupView(i, true, viewGroup);
                viewGroup.AddView(view);

                var childrenCount = GetChildrenCount(i);
                for (var j = 0; j < childrenCount; j++)
                {
                    var childView = GetChildView(i, j, j == childrenCount - 1, viewGroup);
                    viewGroup.AddView(childView);
                }
            }
        }
        public int GetChildrenCount(int groupPosition)
        {
            return _orderDetail.CategoryGroups[groupPosition].Items.Count;
        }

        public View GetChildView(int groupPosition, int childPosition, bool isLastChild, ViewGroup parent)
        {
            // Each call inflates a new row; attachToRoot is false, so parent only supplies layout
            // params and the caller adds the view itself.
            var convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.adapterOrderDetailChildItem, parent, false);

            holder.SetView(convertView);

            SetupChildView(groupPosition, childPosition, convertView, parent, holder);
            return convertView;

        }


        void SetupChildView(int groupPosition, int childPosition, View convertView, ViewGroup parent, ViewHolder holder)
        {
            var orderItem = _orderDetail.CategoryGroups[groupPosition].Items[childPosition];
            // A quantity of 0 shows the name alone; quantity 2 with "Shirt" shows "2 Shirt".
            holder.OrderItemName.Text = orderItem.Quantity == 0 ? orderItem.ItemName : $"{orderItem.Quantity} {orderItem.ItemName}";

            var amount = orderItem.Amount;
            // When either setting is on, the item price text is cleared.
            if (Settings.Views.Orders.PriceHidden.Value || Settings.Views.Orders.HideItemPrices.Value)
            {
                amount = "0.00";
                holder.OrderItemPrice.Text = string.Empty;
            }
            else
                holder.OrderItemPrice.Text = amount.Equals("0.00") ? Settings.Views.Orders.OrderDetailsPriceTBDLabel?.Value : amount;


            // Rows in coupon groups use the coupon caption colour for both name and price; other
            // rows use the label and primary colours.
            var captionColor = _orderDetail.CategoryGroups[groupPosition].IsCoupon ? Settings.Views.Coupons.CouponCaptionColor.Color() : Settings.Views.General.LabelAppearance.TextColor.Color();
            var priceColor = _orderDetail.CategoryGroups[groupPosition].IsCoupon ? Settings.Views.Coupons.CouponCaptionColor.Color() : Settings.Views.General.PrimaryColor.Color();

            holder.OrderItemName.SetTextColor(captionColor);
            holder.OrderItemPrice.SetTextColor(priceColor);

            // Detail lines are hidden when the list is null or empty; the null case returns early
            // after the visibility is set.
            holder.LlOrderItemDetails.Visibility = orderItem.DetailItems == null || !orderItem.DetailItems.Any() ? ViewStates.Gone : ViewStates.Visible;
            holder.LlOrderItemDetails.RemoveAllViews();
            if (orderItem.DetailItems == null)
                return;

            foreach (var item in orderItem.DetailItems)
            {
                var view = LayoutInflater.From(holder.LlOrderItemDetails.Context).Inflate(Resource.Layout.adapterOrderDetailChildItemDetails, holder.LlOrderItemDetails, false);

                detailHolder.SetView(view);

                detailHolder.OrderItemDetailName.Text = item.Name;

                var detailPrice = item.Price;
                // Only HideItemPrices zeroes detail prices; PriceHidden alone leaves them visible.
                if (Settings.Views.Orders.HideItemPrices.Value)
                {
                    detailPrice = "0.00";
                }

                detailHolder.OrderItemDetailPrice.Text = detailPrice;
                // A "0.00" price is made Invisible, so its space is kept; any other text,
                // including empty or null, stays visible.
                detailHolder.OrderItemDetailPrice.Visibility = !string.IsNullOrEmpty(detailPrice) && detailPrice == "0.00" ? ViewStates.Invisible : ViewStates.Visible;

                holder.LlOrderItemDetails.AddView(view);
            }
        }

        public View GetGroupView(int groupPosition, bool isExpanded, ViewGroup parent)
        {
            var convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.adapterOrderDetailGroupItem, parent, false);

            var textView = (TextView)convertView.FindViewById(Resource.Id.tvName);
            var viewDivider = convertView.FindViewById(Resource.Id.dividerOrderDetailGroup);

            // A null, empty or whitespace group name hides the whole header and its divider, so
            // only the items show.
            if (!string.IsNullOrWhiteSpace(_orderDetail.CategoryGroups[groupPosition].GroupName))
            {
                textView.Visibility = ViewStates.Visible;
                convertView.Visibility = ViewStates.Visible;
                viewDivider.Visibility = ViewStates.Visible;
                convertView.Focusable = true;
                ResourceHelpers.SetFrameworkLabelAttributes(textView, _orderDetail.CategoryGroups[groupPosition].GroupName, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
            }
            else
            {
                textView.Visibility = ViewStates.Gone;
                convertView.Visibility = ViewStates.Gone;
                viewDivider.Visibility = ViewStates.Gone;
            }


            return convertView;
        }

        /// <summary>
        /// A coupon group is skipped only under PriceHidden; HideItemPrices alone keeps it.
        /// </summary>
        private bool IsCouponAndCouponIsHidden(int i)
        {
            return _orderDetail.CategoryGroups[i].IsCoupon && Settings.Views.Orders.PriceHidden.Value;
        }

        #region ViewHolder

        /// <summary>
        /// Binds one detail line and resets both fields to empty text in the light font; the price
        /// uses the primary colour.
        /// </summary>
        public class DetailViewHolder
        {
            public TextView OrderItemDetailName { get; set; }

            public TextView OrderItemDetailPrice { get; set; }

            private static AppSettings Settings => AndroidApp.Settings;

            public void SetView(View view)
            {
                OrderItemDetailName = view.FindViewById<TextView>(Resource.Id.tv_OrderItemDetailName);
                OrderItemDetailPrice = view.FindViewById<TextView>(Resource.Id.tv_OrderItemDetailPrice);

                ResourceHelpers.SetFrameworkLabelAttributes(OrderItemDetailName, string.Empty, Settings.Views.General.LabelAppearance.LabelFontLight, Settings.Views.General.LabelAppearance.TextColor);
                ResourceHelpers.SetFrameworkLabelAttributes(OrderItemDetailPrice, string.Empty, Settings.Views.General.LabelAppearance.LabelFontLight, Settings.Views.General.PrimaryColor);

            }
        }
        /// <summary>
        /// Binds one item row and resets its fields to empty text in the regular label font;
        /// SetupChildView then overrides the colours for coupon groups.
        /// </summary>
        public class ViewHolder
        {
            public TextView OrderItemName { get; set; }

            public TextView OrderItemPrice { get; set; }

            public LinearLayout LlOrderItemDetails { get; set; }

            private static AppSettings Settings => AndroidApp.Settings;

            public void SetView(View view)
            {
                OrderItemName = view.FindViewById<TextView>(Resource.Id.tv_OrderItemName);
                OrderItemPrice = view.FindViewById<TextView>(Resource.Id.tv_OrderItemPrice);
                LlOrderItemDetails = view.FindViewById<LinearLayout>(Resource.Id.ll_OrderItemDetails);

                ResourceHelpers.SetFrameworkLabelAttributes(OrderItemName, string.Empty, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
                ResourceHelpers.SetFrameworkLabelAttributes(OrderItemPrice, string.Empty, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.PrimaryColor);
            }
        }

        #endregion

    }
}
