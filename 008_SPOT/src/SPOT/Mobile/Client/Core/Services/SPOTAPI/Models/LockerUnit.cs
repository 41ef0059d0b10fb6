/*
 * Describes one locker compartment: its ID, position, node keys and occupancy. The customer ID and
 * the drop-off and pickup flags are nullable, so each can be left unset.
 */
using System;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class LockerUnit
    {
        public Guid ID { get; set; }
		public int Ordinal { get; set; }
		public string GlobalNodeKey { get; set; }
		public string LocalNodeKey { get; set; }
		public bool Occupied { get; set; }
		public Guid? CustomerID { get; set; }
		public bool? IsDropoff { get; set; }
		public bool? IsPickup { get; set; }
    }
}
