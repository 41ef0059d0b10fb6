/*
 * Holds a route stop's ID, address and location, and builds a display label from the address.
 */
using System;
using System.Linq;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class MultiCustomerStop
    {
        public Guid RouteStopID { get; set; }
        public Address Address { get; set; }
        public GeoLocation Location { get; set; }

        /// <summary>
        /// Joins the non-empty Addressee and Address2 with ", ". For example, "Front desk" and an
        /// empty Address2 give "Front desk", and "Front desk" with "Suite 4" gives "Front desk,
        /// Suite 4". If there is no Address, or both parts are empty, it falls back to object's
        /// ToString, which returns the type name.
        /// </summary>
        public override string ToString()
        {
            if (Address != null)
            {
                var nameLines = new string[] { Address.Addressee, Address.Address2 }.Where(i => !string.IsNullOrEmpty(i)).ToArray();
                if (nameLines.Any())
                {
                    return string.Join(", ", nameLines);
                }
            }
            return base.ToString();
        }
    }
}
