/*
 * Cached Google sign-in row, referenced from an authentication providers row through GoogleId;
 * Enabled is text.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_Google
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string Enabled { get; set; }
        public string ClientID { get; set; }
    }
}
