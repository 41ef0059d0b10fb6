// Stand-in for ZXing.Net.Mobile.Forms.ZXingScannerView (ZXing.Net.Mobile.Forms, not served here): a Forms View over the camera.
// There is no camera here: whoever plays the device hands it what it sees through OnBarcodeSeen.
using System;
using System.Linq;
using ZXing.Mobile;
using Xamarin.Forms;

namespace ZXing.Net.Mobile.Forms
{
    public class ZXingScannerView : View
    {
        public delegate void ScanResultDelegate(Result result);

        public static readonly BindableProperty IsScanningProperty =
            BindableProperty.Create(nameof(IsScanning), typeof(bool), typeof(ZXingScannerView), false);

        DateTime lastResult = DateTime.MinValue;

        public event ScanResultDelegate OnScanResult;

        public bool IsScanning
        {
            get => (bool)GetValue(IsScanningProperty);
            set => SetValue(IsScanningProperty, value);
        }

        public MobileBarcodeScanningOptions Options { get; set; }

        /// <summary>The camera sees a barcode: it is reported while scanning, in a format the options allow, and no sooner than their delay after the last one.</summary>
        public bool OnBarcodeSeen(Result result)
        {
            var options = Options ?? MobileBarcodeScanningOptions.Default;
            var formats = options.PossibleFormats;
            if (!IsScanning || result == null
                || (formats != null && formats.Count > 0 && !formats.Any(f => (f & result.BarcodeFormat) != 0))
                || (DateTime.UtcNow - lastResult).TotalMilliseconds < options.DelayBetweenContinuousScans)
                return false;
            lastResult = DateTime.UtcNow;
            OnScanResult?.Invoke(result);
            return true;
        }
    }
}
