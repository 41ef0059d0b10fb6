/*
 * Holds one coordinate pair as doubles, with an autoincrement key assigned when it is inserted as
 * its own row.
 */
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetLockerOrders_Location
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }
}
