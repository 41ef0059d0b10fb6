/*
 * Root of the cached settings tree: one row holds flat text settings plus eight nullable foreign
 * keys, each naming a child row in its own table. SQLite-net Extensions reads the OneToOne
 * attributes to pair each navigation property with its Id column. Because every relationship is
 * marked CascadeInsert, a recursive insert of this row writes the whole tree, including the
 * Facebook and Google rows two levels down under AuthenticationProviders. Only insertion cascades;
 * no delete cascade is declared, so removing this row leaves its children in their own tables.
 */
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    /// <summary>
    /// Keeps every member from being stripped by the linker, since SQLite-net finds columns by
    /// reflection.
    /// </summary>
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_GeneralSetting
    {
        /// <summary>
        /// Null until the row is inserted; SQLite then assigns the next rowid and SQLite-net writes
        /// it back here.
        /// </summary>
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        /// <summary>
        /// The string argument must match the foreign key property name exactly, or the extension
        /// cannot find the column that stores the child's Id.
        /// </summary>
        [OneToOne("AuthenticationProvidersId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_AuthenticationProvidersSetting AuthenticationProviders { get; set; }
        [ForeignKey(typeof(CachedGetSettings_AuthenticationProvidersSetting))]
        public int? AuthenticationProvidersId { get; set; }
        public string BrandName { get; set; }
        [OneToOne("CustomerReferralId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_CustomerReferralSetting CustomerReferral { get; set; }
        [ForeignKey(typeof(CachedGetSettings_CustomerReferralSetting))]
        public int? CustomerReferralId { get; set; }
        [OneToOne("DataFormatsId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_DataFormatsSetting DataFormats { get; set; }
        [ForeignKey(typeof(CachedGetSettings_DataFormatsSetting))]
        public int? DataFormatsId { get; set; }
        /// <summary>
        /// Flags such as this are stored as strings, not booleans, so comparisons depend on the
        /// exact text the cached data supplied.
        /// </summary>
        public string EnableCaptcha { get; set; }
        public string EnableTwoWayMessaging { get; set; }
        public string GiftCardsMenuEnabled { get; set; }
        public string HidePricesOnOrderView { get; set; }
        public string KioskMenuEnabled { get; set; }
        public string Locality { get; set; }
        public string LogoIcon { get; set; }
        public string OrdersMenuEnabled { get; set; }
        /// <summary>
        /// Separate column from DataFormats.PhoneMask; nothing here keeps the two in step.
        /// </summary>
        public string PhoneMask { get; set; }
        public string RouteScheduling { get; set; }
        [OneToOne("SendMessageId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_SendMessageSetting SendMessage { get; set; }
        [ForeignKey(typeof(CachedGetSettings_SendMessageSetting))]
        public int? SendMessageId { get; set; }
        public string Theme { get; set; }
        public string ThemeCustomURL { get; set; }
        public string AdditionalCSSURL { get; set; }
        public string ShowHeader { get; set; }
        public string ShowFooter { get; set; }
        public string User { get; set; }
        public string Workstation { get; set; }
        /// <summary>
        /// Likewise independent of DataFormats.DateFormat.
        /// </summary>
        public string DateFormat { get; set; }
        public string EnableContact { get; set; }
        public string EnableMessages { get; set; }
        [OneToOne("GeocodingId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_GeocodingSetting Geocoding { get; set; }
        [ForeignKey(typeof(CachedGetSettings_GeocodingSetting))]
        public int? GeocodingId { get; set; }
        public string GiftCardBalanceCheckEnabled { get; set; }
        [OneToOne("GoogleAdwordsId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_GoogleAdwordsSettings GoogleAdwords { get; set; }
        [ForeignKey(typeof(CachedGetSettings_GoogleAdwordsSettings))]
        public int? GoogleAdwordsId { get; set; }
        [OneToOne("GoogleAnalyticsId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_GoogleAnalyticsSettings GoogleAnalytics { get; set; }
        [ForeignKey(typeof(CachedGetSettings_GoogleAnalyticsSettings))]
        public int? GoogleAnalyticsId { get; set; }
        public string ShowEnableDeliveryButton { get; set; }
        [OneToOne("RecaptchaId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_RecaptchaSettings Recaptcha { get; set; }
        [ForeignKey(typeof(CachedGetSettings_RecaptchaSettings))]
        public int? RecaptchaId { get; set; }
    }
}
