using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetInvoiceListArgs
    {
        public int FilterTypeID { get; set; }
        public string StartDate { get; set; }
        public string EndDate { get; set; }
    }

    public class GetInvoiceListReturnObject : List<InvoiceSummary>, ISPOTAPIReturnObject
    {
    }

    public class GetInvoiceDetailsReturnObject : InvoiceSummary, ISPOTAPIReturnObject
    {
        public List<GetInvoiceDetailsReturnObject_Item> Items { get; set; }
    }

    public class GetInvoiceDetailsReturnObject_Item
    {
        public string Department { get; set; }
        public string Description { get; set; }
        public int PieceCount { get; set; }
        public string Price { get; set; }
    }

    public class GetInvoiceListGarmentArgs
    {
        public string Barcode { get; set; }
    }

    public class GetInvoiceListGarmentReturnObject : List<InvoiceSummary>, ISPOTAPIReturnObject
    {
    }

    public class CloseInvoiceArgs
    {
        public Guid InvoiceID { get; set; }
    }

    public class CheckScheduleDeliveryParams
    {
        public bool ReturnOrders { get; set; }
    }

    public class CheckScheduleDeliveryReturnObject : ISPOTAPIReturnObject
    {
        public bool CanScheduleDelivery { get; set; }
        public List<DeliveryInvoice> Invoices { get; set; }
    }

    public class DeliveryInvoice
    {
        public Guid InvoiceID { get; set; }
        public string InvoiceKey { get; set; }
        public Guid SPAccountNodeID { get; set; }
        public string SPAccountNodeName { get; set; }
        public int PieceCount { get; set; }
        public string Price { get; set; }
        public string Balance { get; set; }
        public string ReadyDateTime { get; set; }
    }

    public class SendEmailArgs
    {
        public string Subject { get; set; }
        public string Body { get; set; }
    }
}
