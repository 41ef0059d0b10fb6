/*
 * Request and response shapes for invoice calls: listing invoices by filter and date range or by
 * garment barcode, fetching one invoice's details, closing an invoice, checking whether delivery
 * can be scheduled, and sending an email. Both list responses are plain lists of InvoiceSummary.
 * The details response extends InvoiceSummary with line items, totals, coupons, payments and
 * locker data. Money fields are strings throughout, so nothing in these classes computes or checks
 * totals.
 */
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetInvoiceListArgs
    {
        public int FilterTypeID { get; set; }
        /// <summary>
        /// The dates travel as strings, and nothing here checks their format.
        /// </summary>
        public string StartDate { get; set; }
        public string EndDate { get; set; }
    }

    public class GetInvoiceListReturnObject : List<InvoiceSummary>, ISPOTAPIReturnObject
    {
    }

    /// <summary>
    /// Inherits every InvoiceSummary property, so a details response can be used wherever a summary
    /// is expected.
    /// </summary>
    public class GetInvoiceDetailsReturnObject : InvoiceSummary, ISPOTAPIReturnObject
    {
        public List<GetInvoiceDetailsReturnObject_Item> Items { get; set; }
        public string SubTotal { get; set; }
        public string EnviroTax { get; set; }
        public string TaxTotal { get; set; }
        public string Total { get; set; }
        public string DiscountName { get; set; }
        public string DiscountTotal { get; set; }
        public List<GetInvoiceDetailsReturnObject_Amount> Coupons { get; set; }
        public List<GetInvoiceDetailsReturnObject_Payment> Payments { get; set; }
        public string LockerNumber { get; set; }
        public string LockerPIN { get; set; }
        public string LockerPINType { get; set; }
    }

    /// <summary>
    /// DepartmentName, ItemName and Amount are the screens' (007) names of Department, Description and Price.
    /// </summary>
    public class GetInvoiceDetailsReturnObject_Item
    {
        public string Department { get; set; }
        public string Description { get; set; }
        public int PieceCount { get; set; }
        public string Price { get; set; }
        /// <summary>
        /// These three aliases have no setter and always return the current value of the property
        /// they alias. Changing Department also changes DepartmentName.
        /// </summary>
        public string DepartmentName => Department;
        public string ItemName => Description;
        public string Amount => Price;
        public string CategoryName { get; set; }
        public int Quantity { get; set; }
        public List<GetInvoiceDetailsReturnObject_Detail> Details { get; set; }
        public List<GetInvoiceDetailsReturnObject_Amount> Adjustments { get; set; }
        public List<GetInvoiceDetailsReturnObject_Amount> Alterations { get; set; }
        public List<GetInvoiceDetailsReturnObject_Comment> Comments { get; set; }
    }

    /// <summary>
    /// A descriptor of an item; AmountType 2 gives Price as a percentage of the item's amount.
    /// </summary>
    public class GetInvoiceDetailsReturnObject_Detail
    {
        public string Name { get; set; }
        public string Price { get; set; }
        public int AmountType { get; set; }
    }

    /// <summary>
    /// A single name-and-amount pair. It is reused for invoice coupons and for item adjustments and
    /// alterations, so changing it changes all three.
    /// </summary>
    public class GetInvoiceDetailsReturnObject_Amount
    {
        public string Name { get; set; }
        public string Amount { get; set; }
    }

    public class GetInvoiceDetailsReturnObject_Comment
    {
        public string Comment { get; set; }
    }

    public class GetInvoiceDetailsReturnObject_Payment
    {
        public string AppliedAmount { get; set; }
        public string DetailField { get; set; }
        public string StatusDateTime { get; set; }
        public string TenderTypeToken { get; set; }
    }

    public class GetInvoiceListGarmentArgs
    {
        public string Barcode { get; set; }
    }

    /// <summary>
    /// Has the same shape as GetInvoiceListReturnObject. Only the request differs: it takes a
    /// barcode instead of a filter and dates.
    /// </summary>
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

    /// <summary>
    /// GetReadyOrdersSummaryDelivery has these same two members.
    /// </summary>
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
        /// <summary>
        /// A read-only alias that always equals SPAccountNodeID.
        /// </summary>
        public Guid AccountNodeID => SPAccountNodeID;
    }

    public class SendEmailArgs
    {
        public string Subject { get; set; }
        public string Body { get; set; }
    }
}
