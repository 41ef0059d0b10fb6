/*
 * Provides the order tab for in-process invoices. It requests the InProcess filter, heads the date
 * column with the promised-date caption, shows each row's promised date in the locale date format,
 * and lists rows newest promised date first within each store.
 */
using System;
using System.Collections.Generic;
using Android.Runtime;
using Android.Views;
using SPOT.Mobile.Client.Android.UI.Widget.Adapter;
using SPOT.Mobile.Client.Android.UI.Orders.Model;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.UI.Order;
using System.Linq;

namespace SPOT.Mobile.Client.Android.UI.Orders
{
    public class OrderInProcessFragment : OrderFragment
    {
        protected override int LayoutResourceId => Resource.Layout.Orders_Fragment_InProcess;
        protected override ListHeader OrderHeader => GetOrderHeaderHeader(Settings.Views.Orders.PromisedDateHeader);
        protected override InvoiceFilterType InvoiceFilterType => InvoiceFilterType.InProcess;

        protected override void FillAdditionFields(OrderItem invoice, ListRowItem rowItem)
        {
            rowItem.Date = FormatDate(invoice.PromisedDate, Settings.System.Locality.DateFormat);
        }

        protected override List<OrderItem> SortOrderItems(List<OrderItem> items)
        {
            // First, sort by promised date, second sort is by the invoice number to establish a consistent order 
            return items
                .OrderByDescending(item =>
                {
                    DateTime dt;
                    // An unparsable or missing date counts as 0 ticks, so with descending order
                    // those invoices fall to the end of the store's list.
                    return DateTime.TryParse(item.PromisedDate, out dt) ? dt.Ticks : 0;
                })
                .ThenByDescending(item => item.InvoiceKey)
                .ToList();
        }

        /// <summary>
        /// Tab descriptor used by OrderActivity. Its layout id is the one NewInstance maps back to
        /// this class.
        /// </summary>
        public static ITabPageSourceItem GetTabPageSourceItem()
        {
            return CreateTabPageSourceItem(Resource.Layout.Orders_Fragment_InProcess);
        }
    }
}
