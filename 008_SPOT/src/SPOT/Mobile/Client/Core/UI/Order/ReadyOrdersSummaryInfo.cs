/*
 * Totals for ready orders: order count, piece count and a decimal balance.
 */
namespace SPOT.Mobile.Client.Core.UI.Order
{
    public class ReadyOrdersSummaryInfo
    {
        public int OrdersCount { get; set; }

        public int TotalPieceCount { get; set; }

        public decimal TotalBalance { get; set; }
    }
}
