using System.Collections.Generic;
using System.Linq;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    /// <summary>
    /// Marks the ReturnObject of a SPOT API reply.
    /// </summary>
    public interface ISPOTAPIReturnObject
    {
    }

    /// <summary>
    /// ReturnObject of the requests that answer with no data.
    /// </summary>
    public class EmptyReturnObject : ISPOTAPIReturnObject
    {
    }

    public class GeoLocation
    {
        public static GeoLocation Empty => new GeoLocation();
        public static bool IsNullOrEmpty(GeoLocation location) => location == null || (location.Latitude == 0 && location.Longitude == 0);

        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }

    public class Address
    {
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Addressee { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string PostalCodeMask { get; set; }

        // The address on one line, as the screens show it; empty when it has no parts.
        public override string ToString() => string.Join(", ", new[] { Address1, Address2, City, string.Join(" ", new[] { State, Zip }.Where(p => !string.IsNullOrWhiteSpace(p))) }.Where(p => !string.IsNullOrWhiteSpace(p)));
    }

    public class AddressAndLocation : ISPOTAPIReturnObject
    {
        public Address Address { get; set; }
        public GeoLocation Location { get; set; }
    }

    public class AddressLookupParams
    {
        public string Input { get; set; }
        public GeoLocation Location { get; set; }
        public string Country { get; set; }
    }

    public class CheckAddressArgs
    {
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public bool DisableRouteCheck { get; set; }
    }

    public class AutocompletePrediction
    {
        public string Text { get; set; }
        public string PlaceID { get; set; }
    }

    public class NotificationType
    {
        public string Name { get; set; }
        public string[] AllowedMethods { get; set; }
        public string[] DefaultMethods { get; set; }
    }
}
