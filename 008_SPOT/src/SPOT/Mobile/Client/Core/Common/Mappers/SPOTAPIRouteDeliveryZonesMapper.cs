/*
 * Registers AutoMapper maps in both directions between route delivery zone response items and
 * their cached entities, including the nested route coordinates.
 */
#region

using SPOT.AppFramework;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using AutoMapper;

#endregion

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPIRouteDeliveryZonesMapper : Profile
    {
        #region Constructors

        public SPOTAPIRouteDeliveryZonesMapper()
        {
            CreateMap<GetRouteDeliveryZonesReturnObjectItem, CachedGetRouteDeliveryZonesItem>()
                .Ignore(x => x.Id);
            // Coordinates belong to a zone item, so their key back to that item is passed to
            // Ignore along with Id.
            CreateMap<GetRouteDeliveryZonesReturnObjectItem_RouteCoords, CachedGetRouteDeliveryZonesItem_RouteCoords>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetRouteDeliveryZonesItemId);

            // The maps back to response models pass nothing to Ignore.
            CreateMap<CachedGetRouteDeliveryZonesItem, GetRouteDeliveryZonesReturnObjectItem>();
            CreateMap<CachedGetRouteDeliveryZonesItem_RouteCoords, GetRouteDeliveryZonesReturnObjectItem_RouteCoords>();
        }

        #endregion
    }
}
