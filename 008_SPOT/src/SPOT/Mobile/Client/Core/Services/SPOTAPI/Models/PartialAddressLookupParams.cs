/*
 * Address suggestion query made from partial input. It comes with a location and country, a
 * timeout in milliseconds and a cap on the number of responses.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class PartialAddressLookupParams
    {
        public string Input { get; set; }
        public GeoLocation Location { get; set; }
        public int TimeoutMS { get; set; }
        public int MaximumResponses { get; set; }
        public bool AllowAllResponses { get; set; }
        public string Country { get; set; }
    }
}
