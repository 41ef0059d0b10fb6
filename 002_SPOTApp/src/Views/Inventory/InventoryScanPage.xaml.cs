/*
 * Lets the user scan inventory barcodes with whichever scanner provider the app is set to use
 * (Scandit, ZXing, or none), or type a code and add it by hand, and sends each code to the API as
 * an inventory scan. The constructor builds the scanner view and wires up the two buttons. A
 * scanner hit stops scanning, puts the value in InvoiceKey, submits it, shows a green or red
 * message and then starts scanning again. IsScanning holds the page's idea of the scanner state,
 * and IsWorking stops button taps from overlapping. The screen stays on while the page is shown,
 * and scanning stops when the page is left.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using SPOT.App.Core;
using static SPOT.App.Core.APITChannel;
using Telerik.XamarinForms.Input;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using ZXing;
using ZXing.Mobile;
using ZXing.Net.Mobile.Forms;

namespace SPOT.App.Views.Inventory
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class InventoryScanPage : ContentPage
    {
        /// <summary>
        /// Set by StartScanning and cleared by StopScanning; ToggleScanning reads it to choose
        /// which of the two to call.
        /// </summary>
        private bool IsScanning = false;
        /// <summary>
        /// True while ToggleScanning is awaiting a start or stop, so extra taps are ignored.
        /// </summary>
        private bool IsWorking = false;
        /// <summary>
        /// Created only by InjectZXing, so it stays null under any other provider; only the ZXing
        /// branches use it.
        /// </summary>
        private ZXingScannerView ZXScan;//--For ZXing only

        public InventoryScanPage()
        {
            InitializeComponent();
            if (SPOTApp.IsSmallFormFactor)
            {
                BarcodeArea.HeightRequest = 125;
                ScanButton.HeightRequest = 55;
            }

            // Must run after InitializeComponent, because the scanner view is added into
            // BarcodeArea.
            InitializeScanner();
                        
            Title = $"Scan Inventory ({SPOTApp.CurrentUserInfo?.Initials} at Store {SPOTApp.CurrentStore.NodeNumber})";
           
            // Manual path: submits whatever text is in InvoiceKey.
            AddToSessionButton.Clicked+= async (s, e) =>
            {
                await AddInventoryScan(InvoiceKey.Text);
            };

            ScanButton.Clicked+= async (s,e) =>
            {
                await ToggleScanning();
            };

        }

        private void InitializeScanner()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {
                // With no provider, nothing is added to BarcodeArea, and StartScanning and
                // StopScanning have no case for it, so only the flags and the stop path change.
                case BarcodeScanningProvider.None:
                    break;
                case BarcodeScanningProvider.Scandit:
                    if (SPOTApp.ScanditHandler != null)
                        SPOTApp.ScanditHandler.InjectIntoPage(BarcodeArea, SymbologySet.OneD);
                    break;
                case BarcodeScanningProvider.ZXing:
                    InjectZXing();
                    break;
            }
        }

        private void InjectZXing()//--For ZXing only
        {
            var MobileOptions = MobileBarcodeScanningOptions.Default;
            // The first entry is the bitwise OR of the 1-D formats as a single value; QR_CODE is
            // the second entry.
            MobileOptions.PossibleFormats = new List<BarcodeFormat>
            {
                BarcodeFormat.CODABAR | BarcodeFormat.CODE_39 | BarcodeFormat.CODE_93 | BarcodeFormat.CODE_128 |
                BarcodeFormat.EAN_8 | BarcodeFormat.EAN_13 | BarcodeFormat.ITF | BarcodeFormat.RSS_14 |
                BarcodeFormat.RSS_EXPANDED | BarcodeFormat.UPC_A | BarcodeFormat.UPC_E,
                BarcodeFormat.QR_CODE
            };

            // Milliseconds the view waits between results while it scans continuously.
            MobileOptions.DelayBetweenContinuousScans = 1000;
            ZXScan = new ZXingScannerView
            {
                IsScanning = false,
                Options = MobileOptions,
            };

            // The callback is posted to the main thread so that OnScan can update controls after
            // the vibration.
            ZXScan.OnScanResult += (r) =>
                Device.BeginInvokeOnMainThread(async () =>
                {
                    DeviceServices.Current.Vibrate();
                    await OnScan(r.Text);
                });

            BarcodeArea.Children.Add(ZXScan);
        }

        private async Task ToggleScanning()
        {
            if (IsWorking) return;

            IsWorking = true;
            
            if (IsScanning)
            {
                await StopScanning(100);
            }
            else
            {
                await StartScanning();
            }
            IsWorking = false;
        }

        private async Task StartScanning()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {            
                case BarcodeScanningProvider.ZXing:

                    // For ZXing, starting only sets flags, so the button changes at once.
                    ZXScan.IsScanning = true;                    IsScanning = true;
                    ScanButton.Text = "STOP SCANNING";
                    ScanButton.BackgroundColor = Color.FromHex("#40C040");
                    break;

                case BarcodeScanningProvider.Scandit:

                    if(SPOTApp.ScanditHandler !=null)
                    {
                        // For Scandit, the flag and button change only after the handler has
                        // started; with no handler, nothing changes.
                        await SPOTApp.ScanditHandler.StartScanning(OnScanditScan);
                        
                        IsScanning = true;
                        ScanButton.Text = "STOP SCANNING";
                        ScanButton.BackgroundColor = Color.FromHex("#40C040");
                    }
                    break;
            }
        }

        private async Task StopScanning(int delay = 100)
        {
            // Cleared before any provider work, so a second stop finds the flag already false.
            IsScanning = false;
            switch (SPOTApp.BarcodeScanningProvider)
            {

                case BarcodeScanningProvider.Scandit:

                    SPOTApp.ScanditHandler?.StopScanning();

                    // The button is restyled only after this wait; a delay of 0 or less skips it.
                    if (delay > 0)
                    {
                        await Task.Delay(delay);
                    }
                        
                    ScanButton.Text = "BEGIN SCANNING";
                    ScanButton.BackgroundColor = Color.FromHex("#6923F4");

                    break;

                case BarcodeScanningProvider.ZXing:

                    ZXScan.IsScanning = false;
                    if (delay > 0)
                    {
                        await Task.Delay(delay);
                    }

                    ScanButton.Text = "BEGIN SCANNING";
                    ScanButton.BackgroundColor = Color.FromHex("#6923F4");
                    break;
            }
        }

        /// <summary>
        /// Fits the callback shape Scandit expects; symbology and count are not used.
        /// </summary>
        private async void OnScanditScan(string value, string symbology, int count)
        {
            await OnScan(value);
        }

        private async Task OnScan(string value)
        {
            // Stopping first means no further results arrive while this value is being submitted.
            await StopScanning();

            InvoiceKey.Text = value;
            await AddInventoryScan(value, true);
        }

        private async Task AddInventoryScan(string value, bool resumeScan = false)
        {
            ScanMessage.Text = string.Empty;

            var result = await SPOTApp.APIT.InsertInventoryScan(value, string.Empty);
            if (result.Failed)
            {
                SPOTApp.PlaySound(Sounds.TryAgain);
                ShowErrorMessage(result.Message);
            }
            else
            {
                SPOTApp.PlaySound(Sounds.Beep);
                ShowOKMessage($"Scan Accepted. Check SPOT for results");
            }

            // Scanning restarts whether the insert failed or succeeded, and after manual adds too.
            await StartScanning();
        }

        private void ShowOKMessage(string message)
        {
            ScanMessage.TextColor = Color.Green;
            ScanMessage.Text = message;
        }

        private void ShowErrorMessage(string message)
        {
            ScanMessage.TextColor = Color.Red;
            ScanMessage.Text = message;
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            DeviceServices.Current.KeepScreenOn = true;//--This should only be set to true ON this page
        }

        protected override async void OnDisappearing()
        {
            base.OnDisappearing();

            // Undoes the OnAppearing setting before scanning is stopped on the way out.
            DeviceServices.Current.KeepScreenOn = false;
            await StopScanning();
        }

    }
   
}
