/*
 * Shapes for the ready-orders summary call. The request filters by service type and date strings.
 * The response groups ready invoices with a message, delivery scheduling data and locker orders.
 */
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetReadyOrdersSummaryDelivery
    {
        public bool CanScheduleDelivery { get; set; }

        public List<DeliveryInvoice> Invoices { get; set; }
    }

    public class GetReadyOrdersSummaryInvoices
    {
        public string Message { get; set; }

        public List<InvoiceSummary> Invoices { get; set; }
    }

    public class GetReadyOrdersSummaryParams
    {
        public string ServiceType { get; set; }

        public string StartDate { get; set; }

        public string EndDate { get; set; }
    }

    /// <summary>
    /// Each of the three sections is null when the response omits it.
    /// </summary>
    public class GetReadyOrdersSummaryResponse
    {
        public GetReadyOrdersSummaryInvoices Invoices { get; set; }

        public GetReadyOrdersSummaryDelivery Delivery { get; set; }

        public LockerOrders Lockers { get; set; }
    }
}
