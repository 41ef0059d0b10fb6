using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.Content;
using SPOT.App.Android;
using SPOT.App.Android.Handlers;
using SPOT.App.Android.Scandit;
using ScanditBarcodePicker.Android;
using ScanditBarcodePicker.Android.Recognition;
using SPOT.App.Core;
using SPOT.App.Tests;
using SPOT.App.Views.LoginPage;
using SPOT.App.Views.Scan;
using Xamarin.Forms.Platform.Android;
using Xunit;
using static SPOT.App.Core.APITChannel;

// The host, the app object and the licence backup are process-wide: AppHost.cs (002's tests) turns off parallel runs.
namespace SPOT.App.Android.Tests
{
    public class HostTests
    {
        // On a device the durable id lives in the platform's secure storage.
        class MemoryStorage : ISecureStorage
        {
            readonly Dictionary<string, string> values = new Dictionary<string, string>();
            public Task<string> GetAsync(string key) => Task.FromResult(values.TryGetValue(key, out var value) ? value : null);
            public Task SetAsync(string key, string value) => Task.FromResult(values[key] = value);
        }

        [Fact]
        public async Task MainActivity_StartsTheStaffAppToItsLoginPage()
        {
            SPOTApp.SecureStorage = new MemoryStorage();
            var activity = new MainActivity();
            activity.PerformCreate(null);
            activity.PerformStart();
            activity.PerformResume();

            Assert.IsType<ScanditHandler>(SPOTApp.ScanditHandler);
            Assert.IsType<LicenseBackupHandler>(SPOTApp.LicenseBackupHandler);
            for (int i = 0; i < 600 && !(Xamarin.Forms.Application.Current?.MainPage is LoginPage); i++)
            {
                await Task.Delay(50);
            }
            Assert.IsType<LoginPage>(Xamarin.Forms.Application.Current.MainPage);
            // The new durable device id was backed up through the handler.
            Assert.Equal(await SPOTApp.SecureStorage.GetAsync(SPOTApp.DeviceIdKey), SPOTApp.LicenseBackupHandler.RetrieveDeviceId());
        }

        [Fact]
        public async Task Scandit_ScansAnInvoiceThenALocationOnTheRackPage_AndCommits()
        {
            // Started as the Android host starts it, off a device where Xamarin.Essentials does nothing.
            using var host = await AppHost.StartAsync(() =>
            {
                DeviceServices.Current = new EssentialsDeviceServices();
                Host.Program.Start();
                return (App)Xamarin.Forms.Application.Current;
            });
            SPOTApp.BarcodeScanningProvider = BarcodeScanningProvider.Scandit;
            await host.LoginToMenuAsync();
            await host.Select("Rack Orders");
            await AppHost.Until(() => host.Top is ScanPage);
            var picker = (BarcodePicker)AppHost.All<NativeViewWrapper>(host.Top).Single().NativeView;
            async Task Scan(string code)
            {
                AppHost.Click(host.Top, "ScanButton");
                await AppHost.Until(() => picker.IsScanning);
                Assert.True(picker.OnBarcodeSeen(new Barcode { Data = code, Symbology = Barcode.SymbologyCode128 }));
            }

            await Scan(".MAIN100202");
            await AppHost.Until(() => AppHost.Named<Xamarin.Forms.Label>(host.Top, "InvoiceKeyLabel").Text == "100202");
            await Scan("57");
            await AppHost.Until(() => (string)host.Invoice("100202")["RackLocation"] == "0057");
            SPOTApp.LicenseBackupHandler.SaveDeviceId(null); // the next test's device is a fresh one
        }

        [Fact]
        public void LicenseBackupHandler_SavesAndReadsBackLicenceAndDeviceId()
        {
            var handler = new LicenseBackupHandler(new MainActivity());
            var prefs = global::Android.App.Application.Context.GetSharedPreferences(LicenseBackupHandler.ShareName, FileCreationMode.Private);

            handler.SaveLicense(new LicenseInfo { LicenseType = "T", LicenseStatus = "A", MaximumDurationDays = 14 });
            handler.SaveDeviceId("device-1");
            var licence = handler.RetrieveLicense();
            Assert.Equal(("T", "A", 14), (licence.LicenseType, licence.LicenseStatus, licence.MaximumDurationDays));
            Assert.Equal("device-1", handler.RetrieveDeviceId());
            Assert.Equal("device-1", prefs.GetString(SPOTApp.DeviceIdKey, null));

            // Cleared, they are gone from the preferences too, so the next start finds none.
            handler.SaveLicense(null);
            handler.SaveDeviceId(null);
            Assert.Null(handler.RetrieveLicense());
            Assert.Equal(string.Empty, handler.RetrieveDeviceId());
            Assert.False(prefs.Contains(LicenseBackupHandler.LicenceInfoKey));
            Assert.False(prefs.Contains(SPOTApp.DeviceIdKey));
        }
    }
}
