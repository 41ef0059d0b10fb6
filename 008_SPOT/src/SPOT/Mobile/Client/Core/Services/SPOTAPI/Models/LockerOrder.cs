using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// An entry in a locker bank. The container to a locker.
	/// </summary>
	public class LockerBankEntry
	{
		public Guid ID { get; set; }

		/// <summary>
		/// Node Identity of the Store where the entries were extracted from
		/// </summary>
		public Guid ParentID { get; set; }

		/// <summary>
		/// Value that identifiers the locker bank globally on the server
		/// </summary>
		public string GlobalNodeKey { get; set; }

		/// <summary>
		/// Value that identifies the locker bank within the context of the entity that returned it.
		/// </summary>
		public string LocalNodeKey { get; set; }

		/// <summary>
		/// String Instructions on how to drop off the clothing for Washing
		/// </summary>
		public string DropoffInstructions { get; set; }

		/// <summary>
		/// String Instructions on how to pick up the clothing
		/// </summary>
		public string PickupInstructions { get; set; }

		/// <summary>
		/// String information about how to locate an entry physicall in the Store
		/// </summary>
		public string InteriorDirections { get; set; }

		/// <summary>
		/// Address of the LockerBank
		/// </summary>
		public Address Address { get; set; }

		/// <summary>
		/// Geo Location for distance computation and placing locker bank entries on a map
		/// </summary>
		public GeoLocation Location { get; set; }

		/// <summary>
		/// Value used in a nearest available locker bank computation. Calculated on a spherical radius of the earth
		/// </summary>
		public double Distance { get; set; }

		/// <summary>
		/// Name of the route/driver that will be used to reset locker bank entries after a customer has picked up their clothing.
		/// </summary>
		public string RouteName { get; set; }

		/// <summary>
		/// The list of available locker units at the locker bank entry.
		/// </summary>
		public List<LockerUnit> Lockers { get; set; }
		public bool? Disabled { get; set; }
	}

	/// <summary>
	/// An order destined for a locker
	/// </summary>
	public class LockerOrder
	{
		public DateTime PostedDateTime { get; set; }
		public string LockerBankKey { get; set; }
		public string LockerBankInteriorDirections { get; set; }
		public string LockerBankDropoffInstructions { get; set; }
		public string LockerBankPickupInstructions { get; set; }
		public int LockerBankReturnToStoreInterval { get; set; }
		public Address LockerBankAddress { get; set; }
		public GeoLocation LockerBankLocation { get; set; }
		public string LockerKey { get; set; }

		public Guid CustomerID { get; set; }
		public string CustomerName { get; set; }
		public string CustomerPhone { get; set; }
		public string CustomerEmail { get; set; }
		public string CustomerLockerPIN { get; set; }
		public string CustomerLockerPINType { get; set; }

		public Guid InvoiceID { get; set; }
		public string InvoiceKey { get; set; }
		public int InvoicePieceCount { get; set; }
		public decimal InvoicePrice { get; set; }
		public decimal InvoiceBalance { get; set; }
	}
}
