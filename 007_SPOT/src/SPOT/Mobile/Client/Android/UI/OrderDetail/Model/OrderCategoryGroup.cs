/*
 * A named group of order items, flagged as coupon or not, whose item list starts empty.
 */
using System.Collections.Generic;

using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Model
{
    public class OrderCategoryGroup : Object
    {
        public string GroupName { get; set; }

        public bool IsCoupon { get; set; }

        public List<OrderItemEntry> Items { get; set; } = new List<OrderItemEntry>();
    }
}
