/*
 * Embeds a barcode picker view into a page, with only the symbologies chosen for a scan mode
 * enabled, and reports the first newly recognized code of a scan through a callback.
 * InjectIntoPage must run first, because it creates the picker that StartScanning, the stop, pause
 * and resume methods and DidScan use. StartScanning stores the callback, registers this object as
 * the scan listener and starts the camera only once camera permission is granted. DidScan then
 * stops scanning on the main thread and passes the code data, symbology name and symbology number
 * to the callback.
 */
using Android.App;
using Android.Content;
using Android.Runtime;
using Android.Views;
using ScanditBarcodePicker.Android;
using SPOT.App.Core;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;

namespace SPOT.App.Android.Scandit
{
    public class ScanditHandler : Java.Lang.Object, IScanditHandler, IOnScanListener
    {
        /// <summary>
        /// Receives the code data, the symbology name and the symbology number; replaced on each
        /// StartScanning call.
        /// </summary>
        Action<string, string, int> CompletionHandler;
        BarcodePicker picker;
        /// <summary>
        /// After a permission request is refused this stays true, and later StartScanning calls
        /// neither ask again nor start the camera.
        /// </summary>
        bool DeniedCameraAccess = false;

        public void InjectIntoPage(StackLayout parent, SymbologySet symbologySet)
        {
            // The license key is set on the library before the settings and the picker are built.
            ScanditLicense.AppKey = SPOTApp.ScanditKey;
            ScanSettings settings = ScanSettings.Create();

            //Setting all to false makes it an opt-in rather than opt-out array.
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyEan13, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyEan8, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyUpca, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyUpce, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyDataMatrix, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyQr, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyCode39, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyCode93, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyCode128, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyPdf417, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyInterleaved2Of5, false);
            settings.SetSymbologyEnabled(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyMicroPdf417, false);
            // High density camera mode follows the app setting.
            settings.HighDensityModeEnabled = SPOTApp.AppSettings.HighDensityCameraMode;
            List<BarcodeSymbology> symbologies = null;
            switch(symbologySet)
            {
                // None uses the invoice list, the same as the default branch.
                case SymbologySet.None:
                    symbologies = SPOTApp.AppSettings.InvoiceSymbologies;
                    break;
                case SymbologySet.HighSpeed:
                    symbologies = SPOTApp.AppSettings.HSLSymbologies;
                    break;
                case SymbologySet.Invoice:
                    symbologies = SPOTApp.AppSettings.InvoiceSymbologies;
                    break;
                case SymbologySet.BagTag:
                    symbologies = SPOTApp.AppSettings.BagSymbologies;
                    break;
                case SymbologySet.All:
                    // all = all symbologies enabled with no count limits
                    symbologies = new List<BarcodeSymbology>();
                    // Enables codes 1, 2, 4 and so on, doubling 29 times up to 2^28 = 268435456;
                    // the list stays empty, so the loop below sets no length limits.
                    int code = 1;
                    for(int i = 0; i <= 28; i++) //was 29, 28 is the last valid bit; 29 caused an array out of bounds exception with dotcode.
                    {
                        settings.SetSymbologyEnabled(code, true);
                        code = code * 2;
                    }
                    break;
                default:
                    symbologies = SPOTApp.AppSettings.InvoiceSymbologies;
                    break;
            }
            foreach (var symbology in symbologies)
            {
                int symbologyCode = -1;
                try
                {
                    // Reading Code can throw for a symbology this app does not know, and such
                    // entries are skipped.
                    symbologyCode = symbology.Code;
                }
                catch (Exception)
                {
                    //invalid symbology code, meaning the backend must be newer than the app. Continue
                    continue;
                }
                
                // Only enabled entries with a positive code are applied; every other symbology
                // stays off from the opt-in setup above.
                if (symbologyCode > 0 && symbology.Enabled)
                {
                    settings.SetSymbologyEnabled(symbologyCode, symbology.Enabled);
                    //enable full ascii for certain symbology types
                    if (symbologyCode == ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyCode39)
                    {
                        settings.GetSymbologySettings(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyCode39).SetExtensionEnabled("full_ascii", true);
                    }
                    if (symbologyCode == ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyCode93)
                    {
                        settings.GetSymbologySettings(ScanditBarcodePicker.Android.Recognition.Barcode.SymbologyCode93).SetExtensionEnabled("full_ascii", true);
                    }
                    //set the valid code sizes for the symbology
                    int minSize = 3;
                    int maxSize = 20;
                    // Lengths are kept within 3 to 20: minimum 5 and maximum 12 allow 5 through
                    // 12, while minimum 1 and maximum 30 allow 3 through 20.
                    if (symbology.MinimumScanLength >= 3)
                    {
                        minSize = symbology.MinimumScanLength;
                    }
                    if (symbology.MaximumScanLength <= 20)
                    {
                        maxSize = symbology.MaximumScanLength;
                    }
                    // For example, minimum 15 and maximum 10 leave the single length 10.
                    if (minSize > maxSize)
                    {
                        //Bad configuration, always copy max size instead of minsize
                        minSize = maxSize;
                    }
                    List<short> validCodeSizes = new List<short>();
                    for (int x = minSize; x <= maxSize; x++)
                    {
                        validCodeSizes.Add((short)x);
                    }
                    // Each length in the range, both ends included, becomes an allowed symbol
                    // count for this symbology.
                    settings.GetSymbologySettings(symbologyCode).SetActiveSymbolCounts(validCodeSizes.ToArray());
                }
            }
            picker = new ScanditBarcodePicker.Android.BarcodePicker(global::Android.App.Application.Context, settings);
            picker.OverlayView.SetTorchEnabled(true);
            picker.OverlayView.SetVibrateEnabled(true);
            picker.OverlayView.SetBeepEnabled(true);
            // Wraps the native picker as a Forms view that fills the available space, with a
            // height request of 200.
            NativeViewWrapper view = new NativeViewWrapper(picker);
            view.HeightRequest = 200;
            view.HorizontalOptions = LayoutOptions.FillAndExpand;
            view.VerticalOptions = LayoutOptions.FillAndExpand;
            // Index 1 places the scanner after the parent's first child, so the parent must
            // already hold at least one child.
            parent.Children.Insert(1, view);


        }

        public async Task StartScanning(Action<string, string, int> completionHandler)
        {
            CompletionHandler = completionHandler;
            //this view is most likely added while the page has appeared. Configuring the picker has to happen before starting.
            picker.SetOnScanListener(this);
            await GrantCameraPermissionsThenStartScanning();
        }
        public void StopScanning()
        {
            // The null-conditional calls make stop, pause and resume do nothing before
            // InjectIntoPage has created the picker.
            picker?.StopScanning();
        }
        public void PauseScanning()
        {
            picker?.PauseScanning();
        }
        public void ResumeScanning()
        {
            picker?.ResumeScanning();
        }

        private async Task GrantCameraPermissionsThenStartScanning()
        {
            if(!DeniedCameraAccess)
            {
                //Handle camera access rights
                var status = global::Android.App.Application.Context.CheckSelfPermission(global::Android.Manifest.Permission.Camera) == global::Android.Content.PM.Permission.Granted ? Xamarin.Essentials.PermissionStatus.Granted : Xamarin.Essentials.PermissionStatus.Denied;
                // The current permission is read from the Android context and mapped to Granted or
                // Denied; the user is asked only when it is not already granted.
                if (status != Xamarin.Essentials.PermissionStatus.Granted)
                {
                    status = await Xamarin.Essentials.Permissions.RequestAsync<Xamarin.Essentials.Permissions.Camera>();
                }

                if (status == Xamarin.Essentials.PermissionStatus.Granted)
                {
                    //Start the scanning.
                    picker.StartScanning();
                }
                else
                {
                    DeniedCameraAccess = true;
                }
            }
        }

        public void DidScan(IScanSession session)
        {
            // Only the first newly recognized code is reported; sessions without new codes are
            // ignored.
            if (session.NewlyRecognizedCodes.Count > 0)
            {
                var code = session.NewlyRecognizedCodes[0];
				//the barcode has been read, call the done method and set some results.
				Device.BeginInvokeOnMainThread(() =>
				{
                    //must stop the scanning before the UI is presented else the camera doesn't release.
                    StopScanning();
					CompletionHandler?.Invoke(code.Data,code.SymbologyName, code.Symbology);
                });
            }
        }
    }
}
