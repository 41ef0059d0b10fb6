/*
 * Registers two-way AutoMapper maps between API preference items and cached preference entities.
 */
namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    using SPOT.AppFramework;
    using AutoMapper;

    using Common.Extensions;

    using Data.Entities;

    using Services.SPOTAPI.Models;

    [Preserve(AllMembers = true)]
    public class SPOTAPIPreferencesMapper : Profile
    {
        public SPOTAPIPreferencesMapper()
        {
            // Id is ignored, so the cached key is not copied from the API item.
            CreateMap<GetPreferencesListReturnObjectItem, CachedGetPreferencesItem>()
                .Ignore(x => x.Id);

            CreateMap<CachedGetPreferencesItem, GetPreferencesListReturnObjectItem>();
        }
    }
}
