/*
 * Caches one set of locale formatting settings in SQLite. Its phone masks and postal-code masks
 * are child rows in two separate tables. A recursive insert with children writes the settings row
 * and every mask, and a read with children loads the masks back through their foreign keys.
 */
using System;
using System.Collections.Generic;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetLocalitySettings
    {
        /// <summary>
        /// The key is fixed at 0 and ignores writes, so the table keeps a single settings row and
        /// both mask tables always point to key 0.
        /// </summary>
        [PrimaryKey]
        public int Id { get => 0; set { } }

        public Guid LocalityID { get; set; }
        public string LocalityNameLong { get; set; }
        public string LocalityNameShort { get; set; }
        public string Language { get; set; }
        public string Level2Name { get; set; }
        public string LongDateFormat { get; set; }
        public string PostalCodeName { get; set; }
        public string ShortDateFormat { get; set; }
        public string TimeFormat { get; set; }
        public string WeekdayFormat { get; set; }
        public string CurrencyNameSingular { get; set; }
        public string CurrencyNamePlural { get; set; }
        public string CurrencySymbol { get; set; }
        public string DigitsAfterDecimal { get; set; }
        public string DigitGroupingSymbol { get; set; }
        public string CityLineSequence { get; set; }

        /// <summary>
        /// Each list is matched through the ForeignKey typed to CachedGetLocalitySettings on its
        /// mask class. Only inserts cascade, so deletes do not reach these rows.
        /// </summary>
        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetLocalitySettings_PhoneMask> PhoneMask { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetLocalitySettings_PostalCodeMask> PostalCodeMask { get; set; }
    }

    /// <summary>
    /// Stores one mask string per row, with Id assigned by SQLite on insert.
    /// </summary>
    public class CachedGetLocalitySettings_PhoneMask
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetLocalitySettings))]
        public int CachedGetLocalitySettingsId { get; set; }

        public string Mask { get; set; }
    }

    /// <summary>
    /// Works like the phone mask table but holds the postal-code masks.
    /// </summary>
    public class CachedGetLocalitySettings_PostalCodeMask
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetLocalitySettings))]
        public int CachedGetLocalitySettingsId { get; set; }
        
        public string Mask { get; set; }
    }
}
