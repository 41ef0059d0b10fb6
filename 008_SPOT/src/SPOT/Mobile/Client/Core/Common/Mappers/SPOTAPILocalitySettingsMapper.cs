/*
 * Maps locality settings from the API to a cached entity and back, including the phone and
 * postal-code masks. Each mask string becomes an entity that holds it in Mask, and is turned back
 * into a plain string when read from the cache.
 */
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPILocalitySettingsMapper : AutoMapper.Profile
    {
        public SPOTAPILocalitySettingsMapper()
        {
            CreateMap<LocalitySettingsReturnObject, CachedGetLocalitySettings>()
                .Ignore(x => x.Id);

            CreateMap<CachedGetLocalitySettings, LocalitySettingsReturnObject>();

            // The whole source string goes into Mask. For example, the string "99999" yields an
            // entity with Mask "99999", while Id and CachedGetLocalitySettingsId are left out of
            // the map.
            CreateMap<string, CachedGetLocalitySettings_PhoneMask>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetLocalitySettingsId)
                .Map(x => x.Mask, x => x);

            CreateMap<string, CachedGetLocalitySettings_PostalCodeMask>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetLocalitySettingsId)
                .Map(x => x.Mask, x => x);

            // ConstructUsing builds the string straight from Mask, since a string has no settable
            // members for name matching to fill.
            CreateMap<CachedGetLocalitySettings_PhoneMask, string>()
                .ConstructUsing(x => x.Mask);

            CreateMap<CachedGetLocalitySettings_PostalCodeMask, string>()
                .ConstructUsing(x => x.Mask);
        }
    }
}
