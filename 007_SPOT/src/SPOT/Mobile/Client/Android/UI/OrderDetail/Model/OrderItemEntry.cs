/*
 * One ordered item with its name, counts, amount text and detail lines; DetailItems has no
 * initializer and stays null until assigned, which the adapter treats as having no details.
 */
using System.Collections.Generic;

using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Model
{
    public class OrderItemEntry : Object
    {
        public string ItemName { get; set; }

        public int PieceCount { get; set; }

        public int Quantity { get; set; }

        public string Amount { get; set; }

        public string ItemDetails { get; set; }

        public string ItemDetailsPrice { get; set; }

        public IList<OrderItemDetail> DetailItems { get; set; }

    }

}
