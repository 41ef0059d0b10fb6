/*
 * Models the route delivery zones response as a list of zones. Each zone names a route, a route
 * store and a drop store, and carries a map fill colour and a list of coordinate points.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetRouteDeliveryZonesReturnObject : System.Collections.Generic.List<GetRouteDeliveryZonesReturnObjectItem>, ISPOTAPIReturnObject
    {
    }
    public class GetRouteDeliveryZonesReturnObjectItem
    {

        public string DropStoreID { get; set; }

        public string DropStoreName { get; set; }

        public string MapFillColor { get; set; }

        /// <summary>
        /// Nothing here sorts these points by Ordinal. The list keeps the order of the JSON array
        /// it was read from.
        /// </summary>
        public System.Collections.Generic.List<GetRouteDeliveryZonesReturnObjectItem_RouteCoords> RouteCoords { get; set; }

        public string RouteID { get; set; }

        public string RouteName { get; set; }

        public string RouteStoreID { get; set; }

        public string RouteStoreName { get; set; }
    }
    
    public class GetRouteDeliveryZonesReturnObjectItem_RouteCoords
    {

        public decimal Latitude { get; set; }

        public decimal Longitude { get; set; }

        public int Ordinal { get; set; }
    }
}
