/*
 * Holds the totals for one LockerBankKey: order count, piece count, price and balance, plus the
 * PIN type and PIN. CachedGetLockerOrders stores a list of these inside its SummaryBlob.
 */
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetLockerOrders_LockerSummary
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public string LockerBankKey { get; set; }
        public int OrderCount { get; set; }
        public int TotalPieceCount { get; set; }
        public decimal TotalPrice { get; set; }
        public decimal TotalBalance { get; set; }
        public string LockerPINType { get; set; }
        public string LockerPIN { get; set; }
    }
}
