/*
 * Single-value cached row holding a conversion ID, linked from a general settings row via
 * GoogleAdwordsId.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_GoogleAdwordsSettings
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string ConversionID { get; set; }
    }
}
