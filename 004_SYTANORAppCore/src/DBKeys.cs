/*
 * String constants naming the rows that settings and lists are stored under in the key/value
 * table.
 */
namespace SPOT.App.Core
{
    public class DBKeys
    {
        public const string LastRunDate = "LastRunDate";
        public const string LastLoginInfo = "LastLoginInfo";
        public const string LicenseActivateTime = "LicenseActivation";
        public const string StoreList = "StoreList";
        public const string StoreSettings = "StoreSettings";
        /// <summary>
        /// Holds the same text as StoreList, so both constants read and write the same row.
        /// </summary>
        public const string StoreRouteList = "StoreList";
        public const string UserSettings = "UserSettings";

        /// <summary>
        /// Same text that InitializeAsync uses to load and save the app settings.
        /// </summary>
        public const string SYTANORTracSettings = "SPOTTracSettings";
    }
}
