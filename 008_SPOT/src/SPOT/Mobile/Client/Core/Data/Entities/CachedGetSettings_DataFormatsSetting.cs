/*
 * Flat cached row of display formats and input masks, all stored as strings; it hangs off a
 * general settings row through DataFormatsId.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_DataFormatsSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string DateFormat { get; set; }
        public string LanguageTag { get; set; }
        public string PhoneMask { get; set; }
        public string PostalCodeMask { get; set; }
    }
}
