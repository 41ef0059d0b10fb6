/*
 * Registers AutoMapper maps that copy notification lists and V2 notification settings between API
 * response models and cached entities, both ways, so a response can be stored and rebuilt later.
 * Forward maps leave the cache key columns unset.
 */
namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    using SPOT.AppFramework;
    using AutoMapper;

    using Common.Extensions;
    using Data.Entities;

    using Services.SPOTAPI;
    using Services.SPOTAPI.Models;

    [Preserve(AllMembers = true)]
    public class SPOTAPINotificationsMapper : Profile
    {
        public SPOTAPINotificationsMapper()
        {
            // _Id is ignored, so a newly mapped cache item takes no key from the API item.
            CreateMap<GetNotificationsListReturnObjectItem, CachedGetNotificationsItem>()
                .Ignore(x => x._Id);

            CreateMap<CachedGetNotificationsItem, GetNotificationsListReturnObjectItem>();

            // V2 mappings

            CreateMap<GetNotificationsV2ReturnObject, CachedGetNotificationsV2>()
                .Ignore(x => x._Id)
                .Ignore(x => x._Version);

            CreateMap<NotificationMethod, CachedGetNotificationsV2_NotificationMethod>()
                .Ignore(x => x._Id)
                .Ignore(x => x._NotificationsId);

            // Method lists are joined with "|" into one stored string: ["A","B"] becomes "A|B",
            // and a null list becomes an empty string.
            CreateMap<NotificationType, CachedGetNotificationsV2_NotificationType>()
                .Ignore(x => x._Id)
                .Ignore(x => x._NotificationsId)
                .Map(x => x.AllowedMethods, x => x.AllowedMethods != null ? string.Join("|", x.AllowedMethods) : string.Empty)
                .Map(x => x.DefaultMethods, x => x.DefaultMethods != null ? string.Join("|", x.DefaultMethods) : string.Empty);

            // Splitting reverses the join and drops empty entries, so "A|B" gives ["A","B"]. Empty
            // or null text gives an empty array, so a list that was null before caching comes back
            // empty.
            CreateMap<CachedGetNotificationsV2_NotificationType, NotificationType>()
                .Map(x => x.AllowedMethods, x => !string.IsNullOrEmpty(x.AllowedMethods) ? x.AllowedMethods.Split(new[] { "|" }, System.StringSplitOptions.RemoveEmptyEntries) : new string[] { })
                .Map(x => x.DefaultMethods, x => !string.IsNullOrEmpty(x.DefaultMethods) ? x.DefaultMethods.Split(new[] { "|" }, System.StringSplitOptions.RemoveEmptyEntries) : new string[] { });

            CreateMap<CachedGetNotificationsV2_NotificationMethod, NotificationMethod>();

            CreateMap<CachedGetNotificationsV2, GetNotificationsV2ReturnObject>();
        }
    }
}
