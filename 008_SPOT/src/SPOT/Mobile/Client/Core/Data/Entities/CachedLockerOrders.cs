using System;
using System.Collections.Generic;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetLockerOrders_LockerOrder
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public DateTime PostedDateTime { get; set; }
        public string LockerBankKey { get; set; }
        public string LockerBankInteriorDirections { get; set; }
        public string LockerBankDropoffInstructions { get; set; }
        public string LockerBankPickupInstructions { get; set; }
        public int LockerBankReturnToStoreInterval { get; set; }
        public string LockerBankAddressBlob { get; set; }

        [TextBlob(nameof(LockerBankAddressBlob))]
        public CachedGetLockerOrders_Address LockerBankAddress { get; set; }

        public string LockerBankLocationBlob { get; set; }

        [TextBlob(nameof(LockerBankLocationBlob))]
        public CachedGetLockerOrders_Location LockerBankLocation { get; set; }

        public string LockerKey { get; set; }
        public Guid CustomerID { get; set; }
        public string CustomerName { get; set; }
        public string CustomerPhone { get; set; }
        public string CustomerEmail { get; set; }
        public string CustomerLockerPIN { get; set; }
        public string CustomerLockerPINType { get; set; }
        public Guid InvoiceID { get; set; }
        public string InvoiceKey { get; set; }
        public int InvoicePieceCount { get; set; }
        public decimal InvoicePrice { get; set; }
        public decimal InvoiceBalance { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_LockerOrder : CachedGetLockerOrders_LockerOrder
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_Location : CachedGetLockerOrders_Location
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_LockerSummary : CachedGetLockerOrders_LockerSummary
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_LockerOrders
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public string SummaryBlob { get; set; }

        [TextBlob(nameof(SummaryBlob))]
        public List<CachedGetReadyOrdersSummary_LockerSummary> Summary { get; set; }

        public string OrdersBlob { get; set; }

        [TextBlob(nameof(OrdersBlob))]
        public List<CachedGetReadyOrdersSummary_LockerOrder> Orders { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_InvoiceSummary
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public Guid InvoiceID { get; set; }
        public string InvoiceKey { get; set; }
        public Guid SPAccountNodeID { get; set; }
        public string SPAccountNodeName { get; set; }
        public Guid VisitID { get; set; }
        public int CurrentStatusID { get; set; }
        public bool Voided { get; set; }
        public string PromisedDate { get; set; }
        public int PieceCount { get; set; }
        public string Price { get; set; }
        public string Balance { get; set; }
        public string DepartmentGroupName { get; set; }
        public string DropoffDateTime { get; set; }
        public string ReadyDateTime { get; set; }
        public string SoldDateTime { get; set; }
        public bool OnStorageConveyor { get; set; }
        public string ServiceType { get; set; }
        public Guid? RouteID { get; set; }
        public string RouteName { get; set; }
        public Guid? HotelID { get; set; }
        public string HotelName { get; set; }
        public Guid? LockerID { get; set; }
        public string LockerName { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_DeliveryInvoice
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public Guid InvoiceID { get; set; }
        public string InvoiceKey { get; set; }
        public Guid SPAccountNodeID { get; set; }
        public string SPAccountNodeName { get; set; }
        public int PieceCount { get; set; }
        public string Price { get; set; }
        public string Balance { get; set; }
        public string ReadyDateTime { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_Delivery
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public bool CanScheduleDelivery { get; set; }
        public string InvoicesBlob { get; set; }

        [TextBlob(nameof(InvoicesBlob))]
        public List<CachedGetReadyOrdersSummary_DeliveryInvoice> Invoices { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_Invoices
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public string Message { get; set; }
        public string InvoicesBlob { get; set; }

        [TextBlob(nameof(InvoicesBlob))]
        public List<CachedGetReadyOrdersSummary_InvoiceSummary> Invoices { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public string InvoicesBlob { get; set; }

        [TextBlob(nameof(InvoicesBlob))]
        public CachedGetReadyOrdersSummary_Invoices Invoices { get; set; }

        public string DeliveryBlob { get; set; }

        [TextBlob(nameof(DeliveryBlob))]
        public CachedGetReadyOrdersSummary_Delivery Delivery { get; set; }

        public string LockersBlob { get; set; }

        [TextBlob(nameof(LockersBlob))]
        public CachedGetReadyOrdersSummary_LockerOrders Lockers { get; set; }
    }
}
