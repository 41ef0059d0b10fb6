/*
 * Registers two-way AutoMapper conversions between the locker API models and their cached
 * counterparts for three responses: locker orders, the locker bank list, and a single locker bank.
 * Address and GeoLocation each get one cache variant per response, and LockerUnit gets one for
 * each bank response. This way, when a parent object is mapped, AutoMapper has a map for each
 * nested member. Every map toward the cache excludes _Id.
 */
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPILockersMapper : AutoMapper.Profile
    {
        public SPOTAPILockersMapper()
        {
            // Each Address variant maps back to the same API Address with no members excluded.
            CreateMap<Address, CachedGetLockerOrders_Address>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerOrders_Address, Address>();

            CreateMap<Address, CachedGetLockerBanksItem_Address>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerBanksItem_Address, Address>();

            CreateMap<Address, CachedGetLockerBank_Address>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerBank_Address, Address>();

            CreateMap<GeoLocation, CachedGetLockerOrders_Location>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerOrders_Location, GeoLocation>();

            CreateMap<GeoLocation, CachedGetLockerBanksItem_Location>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerBanksItem_Location, GeoLocation>();

            CreateMap<GeoLocation, CachedGetLockerBank_Location>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerBank_Location, GeoLocation>();

            // LockerUnit has variants only for the bank list and the single-bank responses, not
            // for orders.
            CreateMap<LockerUnit, CachedGetLockerBanksItem_LockerUnit>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerBanksItem_LockerUnit, LockerUnit>();

            CreateMap<LockerUnit, CachedGetLockerBank_LockerUnit>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerBank_LockerUnit, LockerUnit>();

            CreateMap<LockerSummary, CachedGetLockerOrders_LockerSummary>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetLockerOrders_LockerSummary, LockerSummary>();

            // LockerBankAddressBlob and LockerBankLocationBlob are excluded, so this map does not
            // fill them from the order.
            CreateMap<LockerOrder, CachedGetLockerOrders_LockerOrder>()
                .Ignore(x => x._Id)
                .Ignore(x => x.LockerBankAddressBlob)
                .Ignore(x => x.LockerBankLocationBlob);

            CreateMap<CachedGetLockerOrders_LockerOrder, LockerOrder>();

            // SummaryBlob and OrdersBlob are left out of this map, as are the blob members of the
            // two bank entities below.
            CreateMap<LockerOrders, CachedGetLockerOrders>()
                .Ignore(x => x._Id)
                .Ignore(x => x.SummaryBlob)
                .Ignore(x => x.OrdersBlob);

            CreateMap<CachedGetLockerOrders, LockerOrders>();

            // The list item and the single bank exclude the same three blobs next to _Id:
            // AddressBlob, LocationBlob and LockersBlob.
            CreateMap<LockerBankEntry, CachedGetLockerBanksItem>()
                .Ignore(x => x._Id)
                .Ignore(x => x.AddressBlob)
                .Ignore(x => x.LocationBlob)
                .Ignore(x => x.LockersBlob);

            CreateMap<CachedGetLockerBanksItem, LockerBankEntry>();

            CreateMap<GetLockerBankReturnObject, CachedGetLockerBank>()
                .Ignore(x => x._Id)
                .Ignore(x => x.AddressBlob)
                .Ignore(x => x.LocationBlob)
                .Ignore(x => x.LockersBlob);

            CreateMap<CachedGetLockerBank, GetLockerBankReturnObject>();
        }
    }
}
