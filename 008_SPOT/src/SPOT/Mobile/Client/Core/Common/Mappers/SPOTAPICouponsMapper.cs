/*
 * Registers AutoMapper profiles that convert coupon, redeemed-coupon and coupon-image service
 * models to their cached forms and back, so the same data can be written to and read from the
 * local cache.
 */
using AutoMapper;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPICouponsMapper : Profile
	{
		public SPOTAPICouponsMapper()
        {
			// The forward maps mark the cache-side fields with Ignore; the reverse maps list no
			// such fields.
			CreateMap<CustomerCoupon, CachedGetCouponsItem>()
                .Ignore(x => x._Id)
                .Ignore(x => x.IncludeHistory);

			CreateMap<CachedGetCouponsItem, CustomerCoupon>();

			CreateMap<CustomerCoupon, CachedGetRedeemedCouponsItem>()
				.Ignore(x => x._Id)
				.Ignore(x => x.IncludeHistory);

			CreateMap<CachedGetRedeemedCouponsItem, CustomerCoupon>();

			CreateMap<GetCouponImageReturnObject, CachedGetCouponImage>()
                .Ignore(x => x._Id)
				.Ignore(x => x.CouponInstanceID);

			CreateMap<CachedGetCouponImage, GetCouponImageReturnObject>();

		}
	}
}
