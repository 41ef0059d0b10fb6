/*
 * Cached store entries. Each store row links to two address rows, physical and map, both in the
 * address table and told apart by separate foreign-key columns. Hours of operation and the holiday
 * schedule are not tables; TextBlob attributes serialize them into text columns. The hours and
 * holiday-entry classes have no key and exist only inside those blobs.
 */
using SQLite;
using SQLiteNetExtensions.Attributes;
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetStoresItem
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public int Ordinal { get; set; }

        public string Mnemonic { get; set; }

        public Guid StoreID { get; set; }

        public string StoreName { get; set; }

        public string ContactEmailAddress { get; set; }

        public string ContactName { get; set; }

        public string HoursOfOperation { get; set; }

        public string Website { get; set; }

        /// <summary>
        /// PhysicalAddressId and MapAddressId both reference CachedGetStoresItem_Address. The name
        /// passed to OneToOne picks which key column each address property uses, and CascadeInsert
        /// writes the address rows when the store is inserted with children.
        /// </summary>
        [OneToOne("PhysicalAddressId", CascadeOperations = CascadeOperation.CascadeInsert)] // Create cascading relationship
        public CachedGetStoresItem_Address PhysicalAddress { get; set; }

        [ForeignKey(typeof(CachedGetStoresItem_Address))] //Specify the foreign key
        public int? PhysicalAddressId { get; set; }

        [OneToOne("MapAddressId", CascadeOperations = CascadeOperation.CascadeInsert)] // Create cascading relationship
        public CachedGetStoresItem_Address MapAddress { get; set; }

        [ForeignKey(typeof(CachedGetStoresItem_Address))] //Specify the foreign key
        public int? MapAddressId { get; set; }

        public bool HasRoutes { get; set; }

        public bool HasCustomerRoutes { get; set; }

        public bool HasBusinessRoutes { get; set; }

        public bool WebExcludeFromLists { get; set; }

        /// <summary>
        /// Holds the serialized text of HoursOfOperationList. The TextBlob attribute names this
        /// property by string, so renaming one needs the other changed too.
        /// </summary>
        public string HoursOfOperationListBlob { get; set; }

        [TextBlob("HoursOfOperationListBlob")]
        public List<CachedGetStoresItem_StoreHours> HoursOfOperationList { get; set; }

        public string AppIdentity { get; set; }

        public string HolidayScheduleBlob { get; set; }

        /// <summary>
        /// The whole schedule, its Entries list included, is serialized into HolidayScheduleBlob
        /// with the store row.
        /// </summary>
        [TextBlob("HolidayScheduleBlob")]
        public CachedGetStoresItem_HolidaySchedule HolidaySchedule { get; set; }

        public string DistanceFromOrigin { get; set; }

        public string FranchiseStoreListInfo { get; set; }

    }


    public class CachedGetStoresItem_Address
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string Address1 { get; set; }

        public string Address2 { get; set; }

        public string City { get; set; }

        public string Fax { get; set; }

        public decimal GeoLatitude { get; set; }

        public decimal GeoLongitude { get; set; }

        public string Phone { get; set; }

        public string State { get; set; }

        public string Zip { get; set; }

    }


    public class CachedGetStoresItem_StoreHours
    {

        public string Day { get; set; }

        public bool IsOpen { get; set; }

        public string OpeningTime { get; set; }

        public string ClosingTime { get; set; }

    }


    public class CachedGetStoresItem_HolidaySchedule
    {

        public string EntriesBlob { get; set; }

        [TextBlob("EntriesBlob")]
        public List<CachedGetStoresItem_HolidayScheduleEntry> Entries { get; set; }

    }

    public class CachedGetStoresItem_HolidayScheduleEntry
    {

        public string Name { get; set; }

        public DateTime StartDate { get; set; }

        public DateTime EndDate { get; set; }

        public bool DisableProduction { get; set; }

    }

}
