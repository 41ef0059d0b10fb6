/*
 * Registers AutoMapper conversions that let state list items from the API, their cached copies and
 * the address screen's StateModel convert into one another.
 */
using SPOT.AppFramework;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPIStatesMapper : AutoMapper.Profile
    {
        public SPOTAPIStatesMapper()
        {
            CreateMap<GetStatesListItemReturnObject, StateModel>();
            CreateMap<CachedGetStatesItem, StateModel>();

            // Only this direction passes the cache entry's Id to Ignore; the reverse map below has
            // no such call.
            CreateMap<GetStatesListItemReturnObject, CachedGetStatesItem>()
                .Ignore(x => x.Id);

            CreateMap<CachedGetStatesItem, GetStatesListItemReturnObject>();
        }
    }
}
