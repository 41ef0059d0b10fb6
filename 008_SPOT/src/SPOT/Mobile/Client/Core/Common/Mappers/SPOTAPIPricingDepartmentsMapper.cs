/*
 * Registers AutoMapper maps that turn price-table departments and items into cached entities and
 * UI pricing models, and turn cached entities back into API types. The same API types serve as the
 * source for both the cache maps and the UI maps.
 */
namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    using SPOT.AppFramework;
    using AutoMapper;

    using Common.Extensions;
    using Data.Entities;
    
    using Services.SPOTAPI.Models;
    using UI.Pricing.Models;

    [Preserve(AllMembers = true)]
    public class SPOTAPIPricingDepartmentsMapper : Profile
    {
        public SPOTAPIPricingDepartmentsMapper()
        {
            CreateMap<GetPriceTableReturnObjectDepartment, CachedGetPriceTable>()
                .Ignore(x => x.Id);

            // Both the item's own Id and its CachedGetPriceTableId link to a department row are
            // ignored, so neither is set from the API item.
            CreateMap<GetPriceTableReturnObjectItem, CachedGetPriceTable_Items>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetPriceTableId);

            // Service to Model mapping

            CreateMap<GetPriceTableReturnObjectDepartment, PricingDepartmentModel>();

            // The caller's requested destination type picks this UI map or the cache map above.
            CreateMap<GetPriceTableReturnObjectItem, PricingItemModel>();

            // Entity to Service mapping

            CreateMap<CachedGetPriceTable, GetPriceTableReturnObjectDepartment>();

            // Restoring from the cache copies members by matching names only.
            CreateMap<CachedGetPriceTable_Items, GetPriceTableReturnObjectItem>();
        }
    }
}
