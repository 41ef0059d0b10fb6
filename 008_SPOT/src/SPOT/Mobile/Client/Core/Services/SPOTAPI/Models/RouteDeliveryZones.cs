/*
 * One latitude and longitude point of a route, with Ordinal giving its place in the sequence.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class RouteDeliveryZones
    {
        public double Latitude { get; set; }
        public double Longitude { get; set; }
        public int Ordinal { get; set; }
    }
}
