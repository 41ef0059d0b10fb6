/*
 * Order data for the detail screen: identifiers, totals stored as preformatted strings, and lists
 * of category groups, coupons and payments. The lists start empty so they can be filled without
 * null checks, while Discount and Locker stay null until they are set.
 */
using System.Collections.Generic;

using Java.Lang;

using SPOT.Mobile.Client.Android.UI.Menu;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Model
{
    public class OrderDetail
    {
        public string RouteID { get; set; }

        public string InvoiceKey { get; set; }

        public int Quantity { get; set; }

        public string SubTotal { get; set; }

        public string EnviroTax { get; set; }

        public string TaxTotal { get; set; }

        public string Total { get; set; }

        public List<OrderCategoryGroup> CategoryGroups { get; set; } = new List<OrderCategoryGroup>();

        public List<OrderCoupon> Coupons { get; set; } = new List<OrderCoupon>();

        public OrderDiscount Discount { get; set; }

        public OrderLocker Locker { get; set; }

        public List<OrderPayment> OrderPayments { get; set; } = new List<OrderPayment>();
    }
}
