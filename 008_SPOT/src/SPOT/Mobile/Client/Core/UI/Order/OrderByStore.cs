/*
 * Groups order items under one store's ID and name, and the item list starts out empty.
 */
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.UI.Order
{
    public class OrderByStore
    {
        public Guid StoreID { get; set; }

        public string Name { get; set; }

        public List<OrderItem> OrderItems { get; set; } = new List<OrderItem>();
    }
}
