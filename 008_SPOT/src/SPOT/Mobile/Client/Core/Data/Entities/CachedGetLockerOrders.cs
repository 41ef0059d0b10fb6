/*
 * Keeps one cached row of locker order data, whose key always reads 0. The summary list and the
 * order list are each serialized into a text column and restored only by a read with children.
 */
using System.Collections.Generic;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetLockerOrders
    {
        [PrimaryKey]
        public int _Id { get => 0; set { } }

        public string SummaryBlob { get; set; }

        [TextBlob(nameof(SummaryBlob))]
        public List<CachedGetLockerOrders_LockerSummary> Summary { get; set; }

        public string OrdersBlob { get; set; }

        [TextBlob(nameof(OrdersBlob))]
        public List<CachedGetLockerOrders_LockerOrder> Orders { get; set; }
    }
}
