/*
 * Caches one locker bank per SQLite row. Its address, location and locker list are serialized into
 * text columns rather than stored as tables of their own. SQLiteNetExtensions writes each TextBlob
 * property into its paired string column when saving with children and rebuilds it when reading
 * with children. A plain sqlite-net read fills only the blob strings.
 */
using System;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetLockerBank
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public Guid ID { get; set; }
        public Guid ParentID { get; set; }
        public string GlobalNodeKey { get; set; }
        public string LocalNodeKey { get; set; }
        public string DropoffInstructions { get; set; }
        public string PickupInstructions { get; set; }
        public string InteriorDirections { get; set; }
        public string AddressBlob { get; set; }

        /// <summary>
        /// Address is not itself a column. Its serialized text lives in AddressBlob, the string
        /// column the attribute names.
        /// </summary>
        [TextBlob(nameof(AddressBlob))]
        public CachedGetLockerBank_Address Address { get; set; }

        public string LocationBlob { get; set; }
        [TextBlob(nameof(LocationBlob))]
        public CachedGetLockerBank_Location Location { get; set; }

        public string LockersBlob { get; set; }
        /// <summary>
        /// The whole locker list is one text value, so individual lockers cannot be queried in SQL.
        /// Changing one unit means rewriting LockersBlob.
        /// </summary>
        [TextBlob(nameof(LockersBlob))]
        public System.Collections.Generic.List<CachedGetLockerBank_LockerUnit> Lockers { get; set; }
        public string RouteName { get; set; }
    }
    /// <summary>
    /// Stored as text inside the bank's LocationBlob, so this _Id is only part of the serialized
    /// data there.
    /// </summary>
    [Preserve(AllMembers = true)]
    public class CachedGetLockerBank_Location
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }
    /// <summary>
    /// Each locker unit is serialized with the rest of the list into the bank's LockersBlob.
    /// </summary>
    [Preserve(AllMembers = true)]
    public class CachedGetLockerBank_LockerUnit
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }
        public Guid ID { get; set; }
        public string GlobalNodeKey { get; set; }
        public string LocalNodeKey { get; set; }
        public int Ordinal { get; set; }
        public bool Occupied { get; set; }
        public Guid? CustomerID { get; set; }
        public bool? IsDropoff { get; set; }
        public bool? IsPickup { get; set; }
    }
}
