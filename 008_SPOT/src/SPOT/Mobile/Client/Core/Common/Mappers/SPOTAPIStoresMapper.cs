/*
 * Registers AutoMapper conversions in both directions between API store list items and their
 * cached counterparts. The nested address, store hours and holiday schedule types each get their
 * own pair of maps. A cached store can then be turned back into the API shape.
 */
using SPOT.AppFramework;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPIStoresMapper : AutoMapper.Profile
    {
        public SPOTAPIStoresMapper()
        {
            // When a store is cached, the Id, both address ids and the two blob members go through
            // Ignore; this profile sets none of them.
            CreateMap<GetStoreListReturnObjectItem, CachedGetStoresItem>()
                .Ignore(x => x.Id)
                .Ignore(x => x.PhysicalAddressId)
                .Ignore(x => x.MapAddressId)
                .Ignore(x => x.HoursOfOperationListBlob)
                .Ignore(x => x.HolidayScheduleBlob);

            CreateMap<HolidayScheduleEntry, CachedGetStoresItem_HolidayScheduleEntry>();
            // EntriesBlob on the cached schedule also goes through Ignore.
            CreateMap<HolidaySchedule, CachedGetStoresItem_HolidaySchedule>()
                .Ignore(x => x.EntriesBlob);

            // The cached address Id goes through Ignore, just as the store's own Id does.
            CreateMap<GetStoreListReturnObjectItemAddress, CachedGetStoresItem_Address>()
                .Ignore(x => x.Id);

            CreateMap<StoreHours, CachedGetStoresItem_StoreHours>();

            // Going back to the API shape, CustomFields is the only member passed to Ignore.
            CreateMap<CachedGetStoresItem, GetStoreListReturnObjectItem>()
                .Ignore(x => x.CustomFields);

            CreateMap<CachedGetStoresItem_Address, GetStoreListReturnObjectItemAddress>();
            CreateMap<CachedGetStoresItem_StoreHours, StoreHours>();

            CreateMap<CachedGetStoresItem_HolidayScheduleEntry, HolidayScheduleEntry>();
            CreateMap<CachedGetStoresItem_HolidaySchedule, HolidaySchedule>();
        }
    }
}
