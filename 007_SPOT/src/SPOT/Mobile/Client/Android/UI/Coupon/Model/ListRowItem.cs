using System;
using System.Threading.Tasks;
using Android.Graphics;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.Coupon.Model
{
    public class ListRowItem
    {
        public Guid Id { get; set; }
        public string Name { get; set; }
        public DateTime? Date { get; set; }
        public Bitmap Image { get; set; }
        public bool IsLoading { get; set; }

        // The promo code row: CouponCode holds what the customer typed.
        public bool CouponField { get; set; }
        public string CouponCode { get; set; }

        public Func<ListRowItem, Task> OnClick { get; set; }

        public static ListRowItem Create(CustomerCoupon coupon, Func<ListRowItem, Task> onClick)
        {
            return new ListRowItem
            {
                Id = coupon.ID,
                Name = coupon.Name,
                Date = coupon.RedemptionDateTime ?? coupon.AwardedDateTime,
                IsLoading = true,
                OnClick = onClick
            };
        }
    }
}
