/*
 * Lets the user teach the app barcode symbologies by scanning samples. The constructor embeds
 * either a Scandit or a ZXing scanner into BarcodeArea, chosen by the app-wide provider setting.
 * OnAppearing starts scanning after a short delay, and OnDisappearing stops it and lets the screen
 * turn off again. Only Scandit detections reach HandleScan, which checks the code against the
 * shared symbology list, may add to it, shows a modal message, notifies OnLearn and restarts
 * scanning. ZXing results only trigger a vibration.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Input;
using SPOT.App.Core;
using SPOT.App.Views.ModalWait;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;
using ZXing;
using ZXing.Mobile;
using BarcodeScanningProvider = SPOT.App.Core.BarcodeScanningProvider;


namespace SPOT.App.Views.Scan
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class LearnScanPage : ContentPage
    {
        ZXing.Net.Mobile.Forms.ZXingScannerView ZXScan;
        readonly List<BarcodeSymbology> list;
        /// <summary>
        /// Receives a result kind (1 when the scanned code was already in the list, 2 when it was
        /// just added), the symbology name and its code. It may be null, so every call uses
        /// ?.Invoke.
        /// </summary>
        private readonly Action<int, string, int> OnLearn;


        public ICommand OnBackPressed
        {
            get { return backButton.Command; }
            set { backButton.Command = value; }
        }
        public string TitleValue
        {
            get { return titleLabel.Text; }
            set { titleLabel.Text = value; }
        }

        public LearnScanPage(List<BarcodeSymbology> list, Action<int, string, int> onLearn = null)
        {
            InitializeComponent();

            On<Xamarin.Forms.PlatformConfiguration.iOS>().SetUseSafeArea(true);
            Xamarin.Forms.NavigationPage.SetHasNavigationBar(this, false);

            // The list is stored by reference, so entries HandleScan appends are visible to
            // whoever passed it in.
            this.list = list;
            OnLearn = onLearn;
            InitializeScanner();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            DeviceServices.Current.KeepScreenOn = true;

            // A one-shot timer delays scanning by 100 ms. Elapsed runs on a thread-pool thread, so
            // the handler marshals back to the main thread before touching the scanner.
            var timer = new System.Timers.Timer(100) { AutoReset = false };
            timer.Elapsed += (s, e) => { Device.BeginInvokeOnMainThread(async () => await StartScanning()); };
            timer.Start();
        }

        protected override void OnDisappearing()
        {
            StopScanning();
            DeviceServices.Current.KeepScreenOn = false;
            base.OnDisappearing();
        }

        private void InitializeScanner()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {
                case BarcodeScanningProvider.ScanditScanning:
                    SPOTApp.ScanditHandler?.InjectIntoPage(BarcodeArea, SymbologySet.Extended);
                    break;
                case BarcodeScanningProvider.ZXingScanning:
                    InjectZXing();
                    break;
            }
        }

        private void InjectZXing()
        {
            MobileBarcodeScanningOptions options = MobileBarcodeScanningOptions.Default;
            options.PossibleFormats = new List<BarcodeFormat>
            {
                BarcodeFormat.All_1D,
                BarcodeFormat.QR_CODE
            };

            // In continuous mode ZXing waits 1000 ms between results, which limits how often the
            // vibrate handler fires.
            options.DelayBetweenContinuousScans = 1000;

            ZXScan = new ZXing.Net.Mobile.Forms.ZXingScannerView
            {
                IsScanning = false,
                Options = options
            };

            ZXScan.OnScanResult += (result) =>
            {
                Device.BeginInvokeOnMainThread(() =>
                {
                    DeviceServices.Current.Vibrate();
                });
            };

            // Math.Min gives index 1 when the area already has children, placing the scanner after
            // the first child, or index 0 for an empty area.
            BarcodeArea.Children.Insert(Math.Min(1, BarcodeArea.Children.Count), ZXScan);
        }

        private async Task StartScanning()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {
                case BarcodeScanningProvider.ScanditScanning:
                    if (SPOTApp.ScanditHandler != null)
                    {
                        await SPOTApp.ScanditHandler.StartScanning(async (_, symName, symInt) =>
                        {
                            await HandleScan(symName, symInt);
                        });
                    }

                    break;
                case BarcodeScanningProvider.ZXingScanning:
                    // ZXScan is created only in InjectZXing, so this relies on the provider
                    // setting being the same as it was at construction.
                    ZXScan.IsScanning = true;
                    break;
            }
        }

        private void StopScanning()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {
                case BarcodeScanningProvider.ScanditScanning:
                    SPOTApp.ScanditHandler?.StopScanning();
                    break;
                case BarcodeScanningProvider.ZXingScanning:
                    ZXScan.IsScanning = false;
                    break;
            }
        }

        private async Task HandleScan(string name, int code)
        {
            // The known-code check comes first, so a code already in the list yields kind 1 even
            // if it is zero or negative. For example, with code 5 listed, scanning 5 gives kind 1,
            // scanning 7 appends it and gives kind 2, and scanning 0 shows "Unknown symbology".
            if (list.FirstOrDefault(s => s.Code == code) != null)
            {
                using var modalWait = new ModalWaitWrapper();
                SPOTApp.PlaySound(Sounds.OnKey);
                await modalWait.InitAsync($"Symbology \"{name.ToUpper()}\" was detected and activated", Xamarin.Forms.Color.Green, true);
                OnLearn?.Invoke(1, name, code);
                // The 2-second pause keeps the message visible before scanning resumes. The using
                // declaration disposes the modal wait only at the end of this block, after
                // StartScanning has returned.
                await Task.Delay(2000);
                await StartScanning();
            }
            else if (code > 0)
            {
                SPOTApp.PlaySound(Sounds.OnKey);
                // Every new entry gets the same fixed settings; only the name and code come from
                // the scan.
                this.list.Add(new BarcodeSymbology(name, code, 3, 20, true, false));
                using var modalWait = new ModalWaitWrapper();
                await modalWait.InitAsync($"Symbology \"{name.ToUpper()}\" was detected and activated", Xamarin.Forms.Color.Green, true);
                OnLearn?.Invoke(2, name, code);
                await Task.Delay(2000);
                await StartScanning();
            }
            else
            {
                SPOTApp.PlaySound(Sounds.AccessDenied);
                using var modalWait = new ModalWaitWrapper();
                await modalWait.InitAsync("Unknown symbology", Xamarin.Forms.Color.Red, true);
                // Unknown codes pause for a shorter 1 second before scanning restarts.
                await Task.Delay(1000);
                await StartScanning();
            }
        }
    }
}
