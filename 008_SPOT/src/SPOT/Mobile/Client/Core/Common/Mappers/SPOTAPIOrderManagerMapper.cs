/*
 * Registers AutoMapper maps for the ready-orders summary: API invoice summaries to UI order rows,
 * and each response part to and from its cached entity. Forward maps skip key columns and every
 * Blob member, so these maps never fill those members. Some other code must fill them before the
 * entity is complete. Reverse maps copy only members whose names match.
 */
namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    using SPOT.AppFramework;
    using AutoMapper;

    using Common.Extensions;
    using Data.Entities;
    
    using Services.SPOTAPI.Models;

    using UI.Order;

    [Preserve(AllMembers = true)]
    public class SPOTAPIOrderManagerMapper : Profile
    {
        public SPOTAPIOrderManagerMapper()
        {
            // UI mappings
            CreateMap<InvoiceSummary, OrderItem>();

            // Entity mappings
            CreateMap<Address, CachedGetReadyOrdersSummary_Address>()
                .Ignore(x => x._Id);

            CreateMap<GeoLocation, CachedGetReadyOrdersSummary_Location>()
                .Ignore(x => x._Id);

            CreateMap<LockerSummary, CachedGetReadyOrdersSummary_LockerSummary>()
                .Ignore(x => x._Id);

            // The bank address and location Blob members are ignored, even though Address and
            // GeoLocation have their own cache maps below.
            CreateMap<LockerOrder, CachedGetReadyOrdersSummary_LockerOrder>()
                .Ignore(x => x._Id)
                .Ignore(x => x.LockerBankAddressBlob)
                .Ignore(x => x.LockerBankLocationBlob);

            // SummaryBlob and OrdersBlob are not taken from the LockerOrders source, so they stay
            // at their default after mapping.
            CreateMap<LockerOrders, CachedGetReadyOrdersSummary_LockerOrders>()
                .Ignore(x => x._Id)
                .Ignore(x => x.SummaryBlob)
                .Ignore(x => x.OrdersBlob);

            CreateMap<DeliveryInvoice, CachedGetReadyOrdersSummary_DeliveryInvoice>()
                .Ignore(x => x._Id);

            CreateMap<GetReadyOrdersSummaryDelivery, CachedGetReadyOrdersSummary_Delivery>()
                .Ignore(x => x._Id)
                .Ignore(x => x.InvoicesBlob);

            // InvoiceSummary is mapped to OrderItem too; the caller's requested destination type
            // decides which map runs.
            CreateMap<InvoiceSummary, CachedGetReadyOrdersSummary_InvoiceSummary>()
                .Ignore(x => x._Id);

            CreateMap<GetReadyOrdersSummaryInvoices, CachedGetReadyOrdersSummary_Invoices>()
                .Ignore(x => x._Id)
                .Ignore(x => x.InvoicesBlob);

            // All three top-level Blob members are ignored, so mapping a response alone produces a
            // cache row whose invoices, delivery and lockers blobs are unset.
            CreateMap<GetReadyOrdersSummaryResponse, CachedGetReadyOrdersSummary>()
                .Ignore(x => x._Id)
                .Ignore(x => x.InvoicesBlob)
                .Ignore(x => x.DeliveryBlob)
                .Ignore(x => x.LockersBlob);

            // Reverse Entity mappings

            CreateMap<CachedGetReadyOrdersSummary_Address, Address>();
            // Reverse maps have no ignores, so each API member is filled from a cache member of
            // the same name.
            CreateMap<CachedGetReadyOrdersSummary_Location, GeoLocation>();
            CreateMap<CachedGetReadyOrdersSummary_LockerSummary, LockerSummary>();
            CreateMap<CachedGetReadyOrdersSummary_LockerOrder, LockerOrder>();
            CreateMap<CachedGetReadyOrdersSummary_LockerOrders, LockerOrders>();
            CreateMap<CachedGetReadyOrdersSummary_DeliveryInvoice, DeliveryInvoice>();
            CreateMap<CachedGetReadyOrdersSummary_Delivery, GetReadyOrdersSummaryDelivery>();
            CreateMap<CachedGetReadyOrdersSummary_InvoiceSummary, InvoiceSummary>();
            CreateMap<CachedGetReadyOrdersSummary_Invoices, GetReadyOrdersSummaryInvoices>();
            CreateMap<CachedGetReadyOrdersSummary, GetReadyOrdersSummaryResponse>();
        }
    }
}
