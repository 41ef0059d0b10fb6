/*
 * Order tab for invoices that are ready, on the way or awaiting delivery scheduling. Rows are
 * dated from the ready timestamp and sorted with the newest ready time first. SetAdditonRows then
 * regroups them by store and appends action rows. OrderAdapterOnInitAdditionRow styles those rows'
 * buttons and tags each button with its row's store id. The click handlers read that tag back to
 * open the on-my-way screen for that store or the route pickup screen.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Content.Res;
using Android.Graphics;
using Android.OS;
using Android.Support.Annotation;
using Android.Support.V7.Widget;
using Android.Text;
using Android.Views;
using Java.Lang;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Orders.Model;
using SPOT.Mobile.Client.Android.UI.OnMyWay;
using SPOT.Mobile.Client.Android.UI.Widget.Adapter;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Order;

namespace SPOT.Mobile.Client.Android.UI.Orders
{
    public class OrderReadyForPickupFragment : OrderFragment
    {
        protected override int LayoutResourceId => Resource.Layout.fragment_ready_pickup;
        
        protected override ListHeader OrderHeader => GetOrderHeaderHeader(FragmentWithContextProperty.Settings.Views.Orders.ReadyDateHeader.Value);

        /// <summary>
        /// Combines three filter flags into one value by bitwise OR.
        /// </summary>
        protected override InvoiceFilterType InvoiceFilterType => 
            InvoiceFilterType.ProductsOnMyWay | InvoiceFilterType.DeliveryRequest | InvoiceFilterType.ReadyPickup;

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            return base.OnCreateView(inflater, container, savedInstanceState);
        }
        
        /// <summary>
        /// Carries a store id in a button's Tag, which takes Java objects, hence the
        /// Java.Lang.Object base.
        /// </summary>
        private class ButtonParam : Java.Lang.Object
        {
            public Guid StoreId { get; set; }
        }
        
        /// <summary>
        /// Opens the route pickup activity with the HidePickupSection extra set to true.
        /// </summary>
        private void BtnScheduleDelivery_Click(object sender, EventArgs e)
        {
            var intent = new Intent(Activity, typeof(Route.RoutePickupActivity));
            intent.PutExtra("HidePickupSection", true);

            Activity.StartActivity(intent);
        }

        
        protected override void FillAdditionFields(OrderItem invoice, ListRowItem rowItem)
        {
            rowItem.Date = FormatDate(invoice.ReadyDateTime, FragmentWithContextProperty.Settings.System.Locality.DateFormat);
        }

        /// <summary>
        /// Same ordering as the sold tab but on ReadyDateTime: parsed ticks descending, with null
        /// or unparseable times counted as zero so they go last, then InvoiceKey descending.
        /// </summary>
        protected override List<OrderItem> SortOrderItems(List<OrderItem> items)
        {
            return items.OrderByDescending(item => 
                    {
                        return
                            DateTime.TryParse(item.ReadyDateTime, out var dtTmp)
                                ? dtTmp.Ticks
                                : 0;
                    })
                .ThenByDescending(item => item.InvoiceKey)
                .ToList();
        }

        /// <summary>
        /// Rebuilds rows store by store, so each store's rows stay together and are followed by an
        /// on-my-way row and then a delivery row when those apply. Example: [A1, B1, A2] becomes
        /// [A1, A2, OnMyWay A, Delivery A, B1, ...] when store A qualifies for both.
        /// </summary>
        protected override void SetAdditonRows(
            List<IListRowItem> rows, GetReadyOrdersSummaryResponse readyOrdersSummary)
        {
            // GroupBy keeps stores in first-seen order and rows in their original order. ToList
            // forces the grouping now, because rows is cleared next and a deferred query would
            // then see an empty list.
            var groupedStores = rows
                .GroupBy(g => g.StoreId)
                .Select(i => new KeyValuePair<Guid, List<IListRowItem>>(i.Key, i.ToList()))
                .ToList();
            
            rows.Clear();

            groupedStores.ForEach(store =>
            {
                rows.AddRange(store.Value);

                // The on-my-way row needs the feature setting on and a summary invoice whose
                // SPAccountNodeID equals this store id; a null summary or list yields no row.
                if (FragmentWithContextProperty.Settings.Views.Menu.OnMyWayEnabled.Value)
                {
                    if (readyOrdersSummary?.Invoices?.Invoices?.Any(i => i.SPAccountNodeID == store.Key) == true)
                    {
                        rows.Add(new ListRowOnMyWay { StoreId = store.Key });
                    }
                }

                // The delivery row needs CanScheduleDelivery to be true and a delivery invoice
                // from this store. Comparing the nullable results with true treats missing data as
                // false.
                if (readyOrdersSummary?.Delivery?.CanScheduleDelivery == true)
                {
                    if (readyOrdersSummary?.Delivery?.Invoices?.Any(i => i.AccountNodeID == store.Key) == true)
                    {
                        rows.Add(new ListRowDelivery { StoreId = store.Key });
                    }
                }
            });
        }

        /// <summary>
        /// Looks the row up in Model by index. For the two action row kinds, it styles the button
        /// from the appearance settings, stores the row's store id in its Tag and attaches the
        /// click handler. Other kinds are left as inflated.
        /// </summary>
        protected override void OrderAdapterOnInitAdditionRow(View convertView, int index)
        {
            if (Model[index].Type == ListRowType.OnMyWay)
            {
                var button = convertView.FindViewById<Button>(Resource.Id.button);
                var divider = convertView.FindViewById(Resource.Id.divider);
                
                button.SetFrameworkButtonAttributes(
                    FragmentWithContextProperty.Settings.Views.OnMyWay.OnMyWayButtonCaption,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

                // The Tag is how ButtonOnMyWayOnClick learns which store was pressed.
                button.Tag = new ButtonParam { StoreId = Model[index].StoreId };
                button.Click += ButtonOnMyWayOnClick;

                // The divider shows only while the on-my-way setting is on.
                divider.Visibility = 
                    FragmentWithContextProperty.Settings.Views.Menu.OnMyWayEnabled.Value 
                        ? ViewStates.Visible
                        : ViewStates.Gone;
            } 
            else if (Model[index].Type == ListRowType.DeliveryRequest)
            {
                var button = convertView.FindViewById<Button>(Resource.Id.button);
                var divider = convertView.FindViewById(Resource.Id.divider);
                
                button.SetFrameworkButtonAttributes(
                    FragmentWithContextProperty.Settings.Views.RoutePickup.SubmitResponseTitle,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                    FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
                
                button.Tag = new ButtonParam { StoreId = Model[index].StoreId };

                button.Click += BtnScheduleDelivery_Click;
                
                divider.Visibility = ViewStates.Visible;
            }
        }

        /// <summary>
        /// Recovers the store id from the clicked button's Tag, set during row initialisation, and
        /// passes it as text to the on-my-way activity.
        /// </summary>
        private void ButtonOnMyWayOnClick(object sender, EventArgs eventArgs)
        {
            var intent = new Intent(Activity, typeof(OnMyWayActivity));
            var storeId = ((ButtonParam)((Button)sender).Tag).StoreId;
            
            OnMyWayActivity.SetStoreIdToIntent(intent, storeId.ToString());

            StartActivity(intent);
        }

        /// <summary>
        /// Builds the tab entry using this fragment's layout id.
        /// </summary>
        public static ITabPageSourceItem GetTabPageSourceItem()
        {
            return CreateTabPageSourceItem(Resource.Layout.fragment_ready_pickup);
        }
    }
}
