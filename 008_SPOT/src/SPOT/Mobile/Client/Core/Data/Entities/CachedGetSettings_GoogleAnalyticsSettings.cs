/*
 * Cached analytics options linked via GoogleAnalyticsId; the enabled flag and cross-domain values
 * are all plain strings, parsed by whoever reads them.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_GoogleAnalyticsSettings
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string GoogleAnalyticsEnabled { get; set; }
        public string AccountKey { get; set; }
        public string CrossDomainLinker { get; set; }
        public string CrossLinkDomains { get; set; }
    }
}
