namespace SPOT.Mobile.Client.Core.Common.Enums
{
    /// <summary>
    /// Where CachedSPOTAPIManager takes a result from: the local cache, the API, or both.
    /// The other names are the screens' (007) spellings of the same four.
    /// </summary>
    public enum CachePolicy
    {
        OnlyCachedData,
        OnlyActualData,
        CachedAndActualData,
        CachedOrActualData,
        UseCacheOnly = OnlyCachedData, CacheOnly = OnlyCachedData, Cache = OnlyCachedData, MemCache = OnlyCachedData,
        NoCache = OnlyActualData, NetworkOnly = OnlyActualData, Network = OnlyActualData, OnlyRemote = OnlyActualData, Remote = OnlyActualData, Server = OnlyActualData,
        UseApiOnly = OnlyActualData, Actual = OnlyActualData, Reload = OnlyActualData, ReloadIgnoringCacheData = OnlyActualData, RetrieveFromSource = OnlyActualData, LoadAndCache = OnlyActualData,
        CacheAndRetrieveNetwork = CachedAndActualData, Parallel = CachedAndActualData, BackgroundRefreshCache = CachedAndActualData, OnlyRefreshOnOnline = CachedAndActualData,
        RemoteFirst = CachedAndActualData, IfFail = CachedAndActualData, UseCacheWireOnFailureWithBackoff = CachedAndActualData,
        UseCacheIfAvailable = CachedOrActualData, CacheFirst = CachedOrActualData, CacheElseNetwork = CachedOrActualData, NetworkIfNotCached = CachedOrActualData, RetrieveFromCache = CachedOrActualData,
        PreferOffline = CachedOrActualData, IfNotPresentNeedRefresh = CachedOrActualData
    }

    public enum CallbackType
    {
        CachedData,
        ActualData
    }

    /// <summary>
    /// 0 stands for "not chosen yet" (SignUpServiceSelectorModelValidator).
    /// Counter, Route and Locker come first: ToString gives them in the sign-up attempt's comments.
    /// </summary>
    public enum CleaningServiceType
    {
        Undefined = 0,
        Counter = 1, Route = 2, Locker = 3,
        Stores = 1,
        PickupAndDelivery = 2,
        Lockers = 3,
        MobilizeStore = Stores, OnDemand = Stores, PickupDelivery = PickupAndDelivery, Scheduled = PickupAndDelivery, Responsive = Lockers
    }

    /// <summary>
    /// FilterTypeID of the InvoicesList request; the values are flags.
    /// Ready orders are 129, the filter the home-screen widget asks for.
    /// </summary>
    [System.Flags]
    public enum InvoiceFilterType
    {
        ReadyRacked = 1,
        DetailedInProcess = 2,
        Processing = 4,
        SoldClosed = 8,
        ReadyDelivery = 129,
        ReadyPickup = ReadyRacked, ProductsOnMyWay = ReadyRacked, KioskAvailable = ReadyRacked,
        DeliveryRequest = ReadyDelivery, InProcess = DetailedInProcess, Sold = SoldClosed
    }

    /// <summary>
    /// Each value is the wire code of InvoiceSummary.ServiceType ("C", "D", "L").
    /// </summary>
    public enum InvoiceServiceType
    {
        Counter = 'C',
        Delivery = 'D',
        Locker = 'L'
    }

    /// <summary>
    /// Mode of the ValidatePhoneNumber request.
    /// </summary>
    public enum PhoneValidationMode
    {
        Default = 0,
        Badge = 1
    }

    /// <summary>
    /// Names match the phone type strings of the API ("Work" arrives as "Business").
    /// Cell, Work and Primary are other names of the same types; ToString gives the name declared first, the API's.
    /// </summary>
    public enum PhoneType
    {
        Mobile,
        Home,
        Business,
        Principal,
        Other,
        Cell = Mobile, Work = Business, Primary = Principal
    }

    public enum AddressType
    {
        Home = 1
    }

    /// <summary>
    /// The customer's pickup and delivery type on the route (CustomerRouteInfo.PickupType/DeliveryType):
    /// 1 is on demand; without a type the route's fixed schedule applies ("Static" visits).
    /// </summary>
    public enum RouteServiceType
    {
        Scheduled = 0,
        OnDemand = 1,
        None = Scheduled, FixedLocation = Scheduled
    }

    public enum CustomerPickupType
    {
        OneTime = 1
    }

    public enum CustomerDeliveryType
    {
        OneTime = 1
    }

    /// <summary>
    /// RequestType of the GetLockerBanks request, sent by name; also where a locker drop-off took its banks from.
    /// </summary>
    public enum LockerBanksRequestType
    {
        Locker,
        Nearby,
        Recent,
        Owners,
        Destination,
        DestinationForScanned
    }

    /// <summary>
    /// The sign-up terms requirement (setting TermsAndConditionsRequirement): none, "VISIBLE" (read only), "ACKNOWLEDGE" (agree).
    /// </summary>
    public enum TermsRequirementType
    {
        NotProvided,
        View,
        Agree,
        Disable = NotProvided, Visable = View, Optional = View, AcknowledgeConfirm = Agree
    }

    /// <summary>
    /// What sign-up does when no route serves the address (setting FailedAutomaticRouteAssignment).
    /// </summary>
    public enum FailedRouteAssignmentMethod
    {
        Unknown,
        UseDefaultRoute,
        SetPendingRouteStatus,
        NoRouteAssignment,
        SetPendingRoute = SetPendingRouteStatus, NoAssignment = NoRouteAssignment
    }
}
