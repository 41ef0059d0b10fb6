/*
 * Flat cached row of referral options; every value, including the rate and period, is kept as text
 * and must be parsed by whoever reads it.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_CustomerReferralSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string EnableCustomerReferral { get; set; }
        public string ReferralCoupon { get; set; }
        public string ReferralIncentiveRate { get; set; }
        public string ReferralExpirationPeriod { get; set; }
        public string ReferringCustomerMinimumRating { get; set; }
    }
}
