/*
 * Holds a locker bank's data next to the view state a list and map need for it. Create copies the
 * fields of a LockerBankEntry, with its LocalNodeKey used as Name, and keeps the entry itself in
 * Entry. Selected and Even start false, and Marker is left unset for the screen to fill in.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    public class LockerDropItem
    {
        public Guid Id { get; set; }
        public string Name { get; set; }
        public Core.Services.SPOTAPI.Models.Address Address { get; set; }
        public GeoLocation Location { get; set; }
        /// <summary>
        /// Copied as is from the entry and may be null.
        /// </summary>
        public double? Distance { get; set; }
        public string RouteName { get; set; }
        public string DropOffInstructions { get; set; }
        public string PickupInstructions { get; set; }
        public string InteriorDirections { get; set; }


        //View Stuff
        public bool Selected { get; set; }
        public bool Even { get; set; }
        public LockerBankEntry Entry { get; set; }
        /// <summary>
        /// Create does not set this.
        /// </summary>
        public global::Android.Gms.Maps.Model.Marker Marker { get; set; }

        public static LockerDropItem Create(LockerBankEntry lockerBank)
        {
            // A null entry throws here, so no item is ever built without a source.
            if (lockerBank == null)
                throw new ArgumentNullException("lockerBank");

            return new LockerDropItem()
            {
                Id = lockerBank.ID,
                Name = lockerBank.LocalNodeKey,
                RouteName = lockerBank.RouteName,
                Address = lockerBank.Address,
                Location = lockerBank.Location,
                Distance = lockerBank.Distance,
                DropOffInstructions = lockerBank.DropoffInstructions,
                InteriorDirections = lockerBank.InteriorDirections,
                PickupInstructions = lockerBank.PickupInstructions,
                Selected = false,
                Even = false,
                Entry = lockerBank
            };
        }
    }
}
