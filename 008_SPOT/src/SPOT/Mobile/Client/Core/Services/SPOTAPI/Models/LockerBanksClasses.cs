/*
 * Parameter and response shapes for locker bank lookups. A single bank is fetched by LockerID and
 * comes back with its keys, instructions, address, location and locker units. A search can use a
 * location, a barcode or a name pattern, and it returns a plain list of LockerBankEntry.
 */
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetLockerBankParams
    {
        public Guid LockerID { get; set; }
    }

    public class GetLockerBankReturnObject : ISPOTAPIReturnObject
    {
        public Guid ID { get; set; }

        public Guid ParentID { get; set; }

        public string GlobalNodeKey { get; set; }

        public string LocalNodeKey { get; set; }

        public string DropoffInstructions { get; set; }

        public string PickupInstructions { get; set; }

        public string InteriorDirections { get; set; }

        public Address Address { get; set; }

        public GeoLocation Location { get; set; }

        public string RouteName { get; set; }

        public List<LockerUnit> Lockers { get; set; }
    }

    public class GetLockerBanksParams
    {
        public string RequestType { get; set; }

        public double Latitude { get; set; }

        public double Longitude { get; set; }

        public string BarcodeData { get; set; }

        public string NameSearchPattern { get; set; }

        /// <summary>
        /// The defaults of 10000 and 50 apply whenever the caller leaves these properties unset.
        /// This code does not state the unit of the distance.
        /// </summary>
        public double MaximumDistance { get; set; } = 10000;

        public int MaximumEntries { get; set; } = 50;

        /// <summary>
        /// Both include flags default to false, so locker units and disabled banks are left out
        /// unless the caller asks for them.
        /// </summary>
        public bool IncludeLockers { get; set; }

        public bool IncludeDisabled { get; set; }
    }

    public class GetLockerBanksReturnObject : List<LockerBankEntry>, ISPOTAPIReturnObject
    { }
}
