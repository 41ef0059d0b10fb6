/*
 * Cached Facebook sign-in row; it is reached from an authentication providers row via FacebookId,
 * and Enabled is text.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_Facebook
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string Enabled { get; set; }
        public string AppID { get; set; }
        public string AppSecret { get; set; }
    }
}
