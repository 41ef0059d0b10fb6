/*
 * Holds two separate lists about lockers: per-locker-bank totals in LockerSummary entries and the
 * individual LockerOrder records. LockerBankKey is the only key shown, and nothing here ties a
 * summary to its orders.
 */
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class LockerOrders
    {
        public List<LockerSummary> Summary { get; set; }
        public List<LockerOrder> Orders { get; set; }
    }

    public class LockerSummary
    {
        public string LockerBankKey { get; set; }
        public int OrderCount { get; set; }
        public int TotalPieceCount { get; set; }
        public decimal TotalPrice { get; set; }
        public decimal TotalBalance { get; set; }
        public string LockerPINType { get; set; }
        public string LockerPIN { get; set; }
    }
}
