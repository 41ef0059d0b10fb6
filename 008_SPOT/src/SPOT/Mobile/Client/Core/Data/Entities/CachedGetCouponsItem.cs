using SQLite;
using System;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetCouponsItem
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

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

        // the coupons of a GetCoupons read with IncludeHistory, kept apart from those of a read without it
        public bool IncludeHistory { get; set; }
    }
}
