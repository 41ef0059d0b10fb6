using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class CustomerCoupon
    {
        public Guid ID { get; set; }
        public string Name { get; set; }
        public string WebDescription { get; set; }
        public string Barcode { get; set; }
        public string Type { get; set; }
        public string DisplayHtml { get; set; }
        public string DisplayImageVersionKey { get; set; }
        public bool ApplyToNextOrder { get; set; }
        public DateTime? AwardedDateTime { get; set; }
        public DateTime? ExpirationDateTime { get; set; }
        public DateTime? RedemptionDateTime { get; set; }
    }

    public class GetCouponsArgs
    {
        public bool IncludeHistory { get; set; }
    }

    public class GetCouponsListReturnObject : List<CustomerCoupon>, ISPOTAPIReturnObject
    {
    }

    public class GetRedeemedCouponsListReturnObject : List<CustomerCoupon>, ISPOTAPIReturnObject
    {
    }

    public class GetCouponImageArgs
    {
        public Guid CouponInstanceID { get; set; }
    }

    public class GetCouponImageReturnObject : ISPOTAPIReturnObject
    {
        public string ImageBase64 { get; set; }
    }
}
