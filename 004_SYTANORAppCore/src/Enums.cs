namespace SPOT.App.Core
{
    public enum DBResultStatus
    {
        OK,
        NotFound,
        Exception,

        Success = OK,
        Error = Exception,
    }

    public enum CachePolicy
    {
        APIThenCache,
        CacheFirstThenAPI,
        APINoCache,

        RefreshAndContinue = APIThenCache,
        CacheElseGetFreshAndCache = CacheFirstThenAPI,
        ForceRefresh = APINoCache,
    }

    public enum BarcodeScanningProvider
    {
        None,
        Native,
        ManualOnly,
        Scandit,
        ZXing,

        ScanditScanning = Scandit,
        SCANDIT = Scandit,
        ZXingScanning = ZXing,
        ZXING = ZXing,
    }

    public enum Sounds
    {
        ScanBad,
        ScanOK,
        ScanPriceLater,
        ScanAlert,

        Error = ScanBad,
        Bad = ScanBad,
        Failure = ScanBad,
        TryAgain = ScanBad,
        AccessDenied = ScanBad,
        OK = ScanOK,
        Success = ScanOK,
        Beep = ScanOK,
        OnKey = ScanOK,
        PriceLater = ScanPriceLater,
        NeedHelp = ScanAlert,
    }

    public enum SymbologySet
    {
        None,
        HighSpeed,
        Invoice,
        BagTag,
        All,

        Typical1DAnd2D = Invoice,
        OneD = Invoice,
        Extended = All,
    }

    public enum ScanMode
    {
        RackManual,
        RackAutoScan,
        RackAutoPreset,
        ProcessStep,
        Wholesale,
    }
}
