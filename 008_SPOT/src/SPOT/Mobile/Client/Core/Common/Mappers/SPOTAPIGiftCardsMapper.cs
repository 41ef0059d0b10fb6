/*
 * Defines AutoMapper conversions for gift card info from the API: to and from a cached entity, and
 * one way into the gift card UI model.
 */
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPIGiftCardsMapper : AutoMapper.Profile
    {
        public SPOTAPIGiftCardsMapper()
        {
            // Only the cache direction excludes Id; the reverse and UI maps rely on member names
            // alone.
            CreateMap<GiftCardInfoReturnObject, CachedGiftCardInfoItem>()
                .Ignore(x => x.Id);

            CreateMap<CachedGiftCardInfoItem, GiftCardInfoReturnObject>();

            CreateMap<GiftCardInfoReturnObject, GiftCardModel>();
        }
    }
}
