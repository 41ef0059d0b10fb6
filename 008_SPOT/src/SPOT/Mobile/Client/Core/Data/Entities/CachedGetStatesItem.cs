/*
 * Cached state entry with a database-assigned Id, a node GUID, a key and a display name.
 */
using System;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetStatesItem
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public Guid NodeID { get; set; }

        public String Key { get; set; }

        public String Name { get; set; }

    }
}
