using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SPOT.App.Core;
using Telerik.XamarinForms.Input;
using Xamarin.Forms;
using ZXing.Mobile;
using ZXing.Net.Mobile.Forms;

namespace SPOT.App.Views.HSL
{
    /// <summary>
    /// Scans or takes a typed HSL (item tracking label), looks it up, and opens the photo capture for the item.
    /// </summary>
    public class HSLScanPage : ContentPage
    {
        readonly MasterDetailPage MasterPage;
        readonly StackLayout BarcodeArea = new StackLayout { HeightRequest = 200 };
        readonly RadEntry HSLEntry;
        readonly Label ScanMessage;
        ZXingScannerView ZXScan;

        public HSLScanPage(MasterDetailPage masterPage)
        {
            MasterPage = masterPage;
            Title = $"HSL Photo ({SPOTApp.CurrentUserInfo?.Initials} at Store {SPOTApp.CurrentStore?.NodeNumber})";

            HSLEntry = new RadEntry { WatermarkText = "HSL", AutomationId = "HSLEntry", Style = Application.Current.Resources["NormalEntryStyle"] as Style };
            HSLEntry.Completed += async (s, e) => await LookupAsync(HSLEntry.Text);
            var lookupButton = new RadButton { Text = "LOOK UP", AutomationId = "HSLLookup", Style = Application.Current.Resources["ActionButtonStyle"] as Style };
            lookupButton.Clicked += async (s, e) => await LookupAsync(HSLEntry.Text);
            ScanMessage = new Label { AutomationId = "HSLMessage", Style = Application.Current.Resources["MessageLabelStyle"] as Style };

            switch (SPOTApp.BarcodeScanningProvider)
            {
                case BarcodeScanningProvider.Scandit:
                    SPOTApp.ScanditHandler?.InjectIntoPage(BarcodeArea, SymbologySet.HighSpeed);
                    break;

                case BarcodeScanningProvider.ZXing:
                    var options = MobileBarcodeScanningOptions.Default;
                    options.PossibleFormats = new List<ZXing.BarcodeFormat> { ZXing.BarcodeFormat.All_1D, ZXing.BarcodeFormat.QR_CODE };
                    ZXScan = new ZXingScannerView { IsScanning = false, Options = options };
                    ZXScan.OnScanResult += (result) => Device.BeginInvokeOnMainThread(async () => await OnScanAsync(result.Text));
                    BarcodeArea.Children.Add(ZXScan);
                    break;
            }

            Content = new StackLayout
            {
                Padding = new Thickness(20),
                Children = { BarcodeArea, HSLEntry, lookupButton, ScanMessage }
            };
        }

        async Task OnScanAsync(string value)
        {
            StopScanning();
            HSLEntry.Text = value;
            await LookupAsync(value);
        }

        async Task LookupAsync(string hsl)
        {
            hsl = hsl?.Trim();
            ScanMessage.Text = string.Empty;
            if (string.IsNullOrEmpty(hsl) || (SPOTApp.CurrentStoreSettings?.HSLLookupNumericOnly == true && !hsl.All(char.IsDigit)))
            {
                SPOTApp.PlaySound(Sounds.Error);
                ScanMessage.Text = "Please scan or enter a valid HSL.";
                return;
            }

            var result = await SPOTApp.APIT.GetHSLInfo(hsl);
            if (result.Failed || result.ResultObject == null)
            {
                if (!result.Cancelled)
                {
                    SPOTApp.PlaySound(Sounds.Error);
                    ScanMessage.Text = result.Message ?? "The HSL was not found.";
                }
                return;
            }

            var info = result.ResultObject;
            ScanMessage.Text = $"{info.HSLKey}: {info.ClientAccountName} - {info.ItemName}";
            await MasterPage.Detail.Navigation.PushAsync(new HSLImageCapturePage(MasterPage, this, info.InstanceID, async () =>
            {
                HSLEntry.Text = string.Empty;
                await MasterPage.Detail.Navigation.PopAsync();
            }));
        }

        async Task StartScanningAsync()
        {
            if (SPOTApp.BarcodeScanningProvider == BarcodeScanningProvider.Scandit && SPOTApp.ScanditHandler != null)
                await SPOTApp.ScanditHandler.StartScanning(async (data, symbology, code) => await OnScanAsync(data));
            else if (ZXScan != null)
                ZXScan.IsScanning = true;
        }

        void StopScanning()
        {
            if (SPOTApp.BarcodeScanningProvider == BarcodeScanningProvider.Scandit)
                SPOTApp.ScanditHandler?.StopScanning();
            else if (ZXScan != null)
                ZXScan.IsScanning = false;
        }

        protected override async void OnAppearing()
        {
            base.OnAppearing();
            await StartScanningAsync();
        }

        protected override void OnDisappearing()
        {
            base.OnDisappearing();
            StopScanning();
        }
    }
}
