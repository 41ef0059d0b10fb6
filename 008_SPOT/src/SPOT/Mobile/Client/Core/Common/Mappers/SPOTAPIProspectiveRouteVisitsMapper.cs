/*
 * Registers AutoMapper maps between the prospective route visits response models and their cached
 * entity types, in both directions. The constructor only records the maps, and they take effect
 * once the profile is added to a mapper configuration. Each nested type gets its own map so that a
 * parent map can convert its children. On the way into the cache, each map passes Id and any
 * parent key to Ignore.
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
    public class SPOTAPIProspectiveRouteVisitsMapper : Profile
    {
        #region Constructors

        public SPOTAPIProspectiveRouteVisitsMapper()
        {
            // The root has no parent, so only Id is passed to Ignore.
            CreateMap<GetProspectiveRouteVisitsReturnObject, CachedGetProspectiveRouteVisits>()
                .Ignore(x => x.Id);
            // Children of the root carry a key back to it, so both Id and that key are passed to
            // Ignore.
            CreateMap<GetProspectiveRouteVisitsReturnObject_RouteVisit, CachedGetProspectiveRouteVisits_RouteVisit>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetProspectiveRouteVisitsId);
            CreateMap<GetProspectiveRouteVisitsReturnObject_PickupDeliveryAssociation, CachedGetProspectiveRouteVisits_PickupDeliveryAssociation>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetProspectiveRouteVisitsId);
            // Addresses and geolocations sit under a route visit, so their parent key points to
            // the route visit rather than the root.
            CreateMap<GetProspectiveRouteVisitsReturnObject_Address, CachedGetProspectiveRouteVisits_Address>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetProspectiveRouteVisits_RouteVisitId);
            CreateMap<GetProspectiveRouteVisitsReturnObject_GeoLocation, CachedGetProspectiveRouteVisits_GeoLocation>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetProspectiveRouteVisits_RouteVisitId);
            // Delivery entries are a third level, under a pickup-delivery association.
            CreateMap<GetProspectiveRouteVisitsReturnObject_DeliveryEntry, CachedGetProspectiveRouteVisits_DeliveryEntry>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetProspectiveRouteVisits_PickupDeliveryAssociationId);

            // The maps from cache back to response models pass nothing to Ignore and rely on
            // AutoMapper's matching of member names.
            CreateMap<CachedGetProspectiveRouteVisits, GetProspectiveRouteVisitsReturnObject>();
            CreateMap<CachedGetProspectiveRouteVisits_RouteVisit, GetProspectiveRouteVisitsReturnObject_RouteVisit>();
            CreateMap<CachedGetProspectiveRouteVisits_PickupDeliveryAssociation, GetProspectiveRouteVisitsReturnObject_PickupDeliveryAssociation>();
            CreateMap<CachedGetProspectiveRouteVisits_Address, GetProspectiveRouteVisitsReturnObject_Address>();
            CreateMap<CachedGetProspectiveRouteVisits_GeoLocation, GetProspectiveRouteVisitsReturnObject_GeoLocation>();
            CreateMap<CachedGetProspectiveRouteVisits_DeliveryEntry, GetProspectiveRouteVisitsReturnObject_DeliveryEntry>();
        }

        #endregion
    }
}
