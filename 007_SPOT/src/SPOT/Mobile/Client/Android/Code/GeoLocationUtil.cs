using System;

namespace SPOT.Mobile.Client.Android.Code
{
    public static class GeoLocationUtil
    {
        private const double EarthRadiusMiles = 3958.8;

        /// <summary>
        /// The great-circle distance in miles between two points (degrees), by the haversine formula.
        /// </summary>
        public static double DistanceMilesHaversine(double lat1, double lon1, double lat2, double lon2)
        {
            var dLat = ToRadians(lat2 - lat1);
            var dLon = ToRadians(lon2 - lon1);
            var a = Math.Sin(dLat / 2) * Math.Sin(dLat / 2)
                    + Math.Cos(ToRadians(lat1)) * Math.Cos(ToRadians(lat2)) * Math.Sin(dLon / 2) * Math.Sin(dLon / 2);
            return EarthRadiusMiles * 2 * Math.Atan2(Math.Sqrt(a), Math.Sqrt(1 - a));
        }

        private static double ToRadians(double degrees)
        {
            return degrees * Math.PI / 180;
        }
    }
}
