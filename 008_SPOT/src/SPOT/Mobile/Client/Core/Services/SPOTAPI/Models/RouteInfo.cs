/*
 * Describes a route: its ID, name and type, the drop store and route store by ID and name, and the
 * customer type. It also holds a same-day cutoff time kept as a string, and the coordinate points
 * and fill color used for mapping.
 */
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class RouteInfo
    {
        public Guid RouteID { get; set; }
        public string RouteName { get; set; }
        public Guid DropStoreID { get; set; }
        public string DropStoreName { get; set; }
        public Guid RouteStoreID { get; set; }
        public string RouteStoreName { get; set; }
        public string RouteType { get; set; }
        public string CustomerType { get; set; }
        public string SameDayCutoffTime { get; set; }
        public List<RouteDeliveryZones> RouteCoords { get; set; }
        public string MapFillColor { get; set; }
    }
}
