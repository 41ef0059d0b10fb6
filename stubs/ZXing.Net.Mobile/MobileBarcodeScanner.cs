// Stand-in for ZXing.Net.Mobile's Android scanner (ZXingNetMobile: ZXing.Mobile.MobileBarcodeScanner and its ZxingActivity).
// Scanning opens the scanner screen with the app's overlay over the camera. There is no camera here: the person at the device
// hands it the barcode it sees (or cancels), and it is read when analysis runs and a symbology the options allow can carry it.
using System;
using System.Linq;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;

namespace ZXing.Mobile
{
    public class MobileBarcodeScanner : Java.Lang.Object
    {
        static Context context;

        internal ZxingActivity Screen { get; set; }
        internal bool Paused { get; private set; }

        public static void Initialize(Application app) => context = app;

        public bool UseCustomOverlay { get; set; }
        public View CustomOverlay { get; set; }

        // Opens the scanner screen; each barcode read goes to the handler, until the scan is cancelled.
        public void ScanContinuously(MobileBarcodeScanningOptions options, Action<Result> scanHandler)
        {
            Paused = false;
            ZxingActivity.Starting = (this, options ?? MobileBarcodeScanningOptions.Default, scanHandler);
            context.StartActivity(new Intent(context, typeof(ZxingActivity)).AddFlags(ActivityFlags.NewTask));
        }

        public void Cancel() => Screen?.Finish();

        public void PauseAnalysis() => Paused = true;

        public void ResumeAnalysis() => Paused = false;
    }

    [Activity(Label = "Scanner")]
    public class ZxingActivity : Activity
    {
        const string Prompt = "Camera scanner (scan TEXT | scan cancel)";
        internal static (MobileBarcodeScanner scanner, MobileBarcodeScanningOptions options, Action<Result> handler) Starting;
        MobileBarcodeScanner scanner;
        MobileBarcodeScanningOptions options;
        Action<Result> handler;
        DateTime lastResult = DateTime.MinValue;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            (scanner, options, handler) = Starting;
            scanner.Screen = this;
            SetContentView(scanner.UseCustomOverlay && scanner.CustomOverlay != null ? scanner.CustomOverlay : new FrameLayout(this));
            Look();
        }

        void Look() => AndroidDevice.Device.Ask("scan", Prompt, Seen);

        void Seen(string text)
        {
            if (IsFinishing || IsDestroyed)
            {
                return;
            }
            if (text == null)
            {
                Finish();
                return;
            }
            var format = Symbology(text);
            if (!scanner.Paused && format != null && (DateTime.UtcNow - lastResult).TotalMilliseconds >= options.DelayBetweenContinuousScans)
            {
                lastResult = DateTime.UtcNow;
                handler?.Invoke(new Result(text, null, null, format.Value));
            }
            if (!IsFinishing)
            {
                Look();
            }
        }

        // The barcode the camera sees is printed in some symbology that the person does not name: the first that can carry
        // the text, of the formats the options allow (any: the common Code 128, else QR, which carries any text).
        BarcodeFormat? Symbology(string text)
        {
            var allowed = options.PossibleFormats?.Aggregate((BarcodeFormat)0, (all, f) => all | f) ?? 0;
            var candidates = allowed == 0
                ? new[] { BarcodeFormat.CODE_128, BarcodeFormat.QR_CODE }
                : Enum.GetValues<BarcodeFormat>().Where(f => f != 0 && (f & (f - 1)) == 0 && (allowed & f) != 0);
            foreach (var format in candidates)
            {
                try
                {
                    new MultiFormatWriter().encode(text, format, 1, 1);
                    return format;
                }
                catch (Exception)
                {
                }
            }
            return null;
        }

        protected override void OnDestroy()
        {
            base.OnDestroy();
            if (scanner?.Screen == this)
            {
                scanner.Screen = null;
            }
            AndroidDevice.Device.Current?.CancelRequests("scan");
        }
    }
}
