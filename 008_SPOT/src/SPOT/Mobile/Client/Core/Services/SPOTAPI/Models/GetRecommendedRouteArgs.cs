/*
 * Bundles an entry mode string, a location and an address, with no defaults or checks.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetRecommendedRouteArgs
    {
        public string EntryMode { get; set; }

        public GeoLocation Location { get; set; }

        public Address Address { get; set; }
    }
}
