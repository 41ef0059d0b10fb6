namespace SPOT.Mobile.Client.Core.Data
{
    /// <summary>
    /// Keys of the JSON records kept in the KeyValuePair table.
    /// </summary>
    public static class RecordKeys
    {
        public const string CachedGetCreditCardSettings = "CachedGetCreditCardSettings";
        public const string CachedGetCustomer = "CachedGetCustomer";
        public const string CachedGetInvoices = "CachedGetInvoices";
        public const string CachedGetLocalitySettings = "CachedGetLocalitySettings";
        public const string CachedGetLockerBank = "CachedGetLockerBank";
        public const string CachedGetLockerBanks = "CachedGetLockerBanks";
        public const string CachedGetLockerOrders = "CachedGetLockerOrders";
        public const string CachedGetNotificationsV1 = "CachedGetNotificationsV1";
        public const string CachedGetNotificationsV2 = "CachedGetNotificationsV2";
        public const string CachedGetPreferences = "CachedGetPreferences";
        public const string CachedGetPriceTable = "CachedGetPriceTable";
        public const string CachedGetProspectiveRouteVisits = "CachedGetProspectiveRouteVisits";
        public const string CachedGetReadyOrdersSummary = "CachedGetReadyOrdersSummary";
        public const string CachedGetRouteDeliveryZones = "CachedGetRouteDeliveryZones";
        public const string CachedGetStates = "CachedGetStates";
        public const string CachedGetStores = "CachedGetStores";
        public const string CachedGiftCards = "CachedGiftCards";
        public const string CustomerConnectSettings = "CustomerConnectSettings";
        public const string MetaStoreCache = "MetaStoreCache";
    }
}
