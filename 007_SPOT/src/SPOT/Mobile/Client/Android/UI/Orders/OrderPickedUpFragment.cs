/*
 * Order tab listing sold invoices: it supplies the sold filter, the sold-date column caption and
 * its layout, writes each row's date from the invoice's sold timestamp, and orders rows with the
 * newest sale first. The shared order base class drives these overrides, and the static factory
 * builds the tab entry for the same layout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Graphics;
using Android.Support.Annotation;
using Android.Support.V7.Widget;
using Android.Text;
using Android.Views;
using Android.Widget;
using Java.Lang;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Orders.Model;
using SPOT.Mobile.Client.Android.UI.Widget.Adapter;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.UI.Order;

namespace SPOT.Mobile.Client.Android.UI.Orders
{
    public class OrderPickedUpFragment : OrderFragment
    {
        protected override int LayoutResourceId => Resource.Layout.fragment_picked_up;
        
        protected override ListHeader OrderHeader => GetOrderHeaderHeader(FragmentWithContextProperty.Settings.Views.Orders.SoldDateHeader.Value);

        protected override InvoiceFilterType InvoiceFilterType => InvoiceFilterType.Sold;

        protected override void FillAdditionFields(OrderItem invoice, ListRowItem rowItem)
        {
            rowItem.Date = FormatDate(invoice.SoldDateTime, FragmentWithContextProperty.Settings.System.Locality.DateFormat);
        }

        /// <summary>
        /// Sorts by parsed sold time descending, then InvoiceKey descending. A null or unparseable
        /// timestamp counts as zero ticks, so such invoices sink below every dated one, and ties,
        /// including all undated ones, are ordered by key.
        /// </summary>
        protected override List<OrderItem> SortOrderItems(List<OrderItem> items)
        {
            return items.OrderByDescending(item => 
                    {
                        return
                            DateTime.TryParse(item.SoldDateTime, out var dtTmp)
                                ? dtTmp.Ticks
                                : 0;
                    })
                .ThenByDescending(item => item.InvoiceKey)
                .ToList();
        }

        public static ITabPageSourceItem GetTabPageSourceItem()
        {
            return CreateTabPageSourceItem(Resource.Layout.fragment_picked_up);
        }
    }
}
