namespace SPOT.Mobile.Client.Core.Common.Enums
{
    /// <summary>
    /// Where CachedSPOTAPIManager takes a result from: the local cache, the API, or both.
    /// </summary>
    public enum CachePolicy
    {
        OnlyCachedData,
        OnlyActualData,
        CachedAndActualData,
        CachedOrActualData
    }

    public enum CallbackType
    {
        CachedData,
        ActualData
    }

    /// <summary>
    /// 0 stands for "not chosen yet" (SignUpServiceSelectorModelValidator).
    /// </summary>
    public enum CleaningServiceType
    {
        Stores = 1,
        PickupAndDelivery = 2,
        Lockers = 3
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
        ReadyDelivery = 129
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
    /// </summary>
    public enum PhoneType
    {
        Mobile,
        Home,
        Business,
        Principal,
        Other
    }

    public enum AddressType
    {
        Home = 1
    }

    public enum RouteServiceType
    {
        OnDemand = 1
    }

    public enum CustomerPickupType
    {
        OneTime = 1
    }

    public enum CustomerDeliveryType
    {
        OneTime = 1
    }
}
