/*
 * Flat cached row of pickup and scheduling options with no relationship attributes, so it is
 * stored and read as a standalone row.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_PickupSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string AllowDeliveryDateSelection { get; set; }
        public string AllowNonRoutePickup { get; set; }
        public string AllowTimeSelection { get; set; }
        public string BypassWebRequests { get; set; }
        public string MenuSynonym { get; set; }
        /// <summary>
        /// A day count kept as text; callers must parse it before any date arithmetic.
        /// </summary>
        public string MinimumDaysAfterPickup { get; set; }
        public string SendCustomerEmail { get; set; }
        public string SendManagerEmail { get; set; }
        public string TermsAndConditionsAcceptanceRequired { get; set; }
        public string TermsAndConditionsURL { get; set; }
    }
}
