// Stand-in for ZXing.Mobile.MobileBarcodeScanningOptions (ZXing.Net.Mobile, not served here).
using System.Collections.Generic;

namespace ZXing.Mobile
{
    public class MobileBarcodeScanningOptions
    {
        public List<BarcodeFormat> PossibleFormats { get; set; } = new List<BarcodeFormat>();

        public int DelayBetweenContinuousScans { get; set; } = 1000;

        public static MobileBarcodeScanningOptions Default => new MobileBarcodeScanningOptions();
    }
}
