using System.Linq;
using System.Threading.Tasks;
using Rg.Plugins.Popup.Services;
using SPOT.App.Core;
using SPOT.App.Views;
using SPOT.App.Views.HSL;
using SPOT.App.Views.Inventory;
using SPOT.App.Views.LoginPage;
using SPOT.App.Views.Licensing;
using SPOT.App.Views.Scan;
using SPOT.App.Views.Settings;
using Telerik.XamarinForms.DataGrid;
using Telerik.XamarinForms.Input;
using Xamarin.Forms;
using Xunit;
using static SPOT.App.Core.APITChannel;

namespace SPOT.App.Tests
{
    public class PagesTests
    {
        [Fact]
        public async Task Settings_AreSaved_AndLoadedAtTheNextStart()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("Settings");
            await AppHost.Until(() => host.Top is SettingsPage);
            var page = host.Top;

            page.FindByName<Switch>("ContinuousScanToggleButton").IsToggled = true;
            AppHost.Click(page, "InvoiceDisableAll");
            Assert.All(page.FindByName<RadDataGrid>("InvoiceGrid").ItemsSource.Cast<BarcodeSymbology>(), s => Assert.False(s.Enabled));
            AppHost.Click(page, "SaveSettings");
            await host.Popup("Settings Saved");

            await SPOTApp.InitializeAsync();
            Assert.True(SPOTApp.AppSettings.ContinuousScanMode);
            Assert.All(SPOTApp.AppSettings.InvoiceSymbologies, s => Assert.False(s.Enabled));
            Assert.All(SPOTApp.AppSettings.HSLSymbologies, s => Assert.True(s.Enabled));
        }

        [Fact]
        public async Task LearnScan_EnablesAKnownSymbology_AndAddsANewOne()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            SPOTApp.AppLicense = new LicenseInfo { LicenseType = "R", LicenseStatus = "A" };
            SPOTApp.ScanditHandler = host;
            await host.Select("Settings");
            await AppHost.Until(() => host.Top is SettingsPage);
            var page = host.Top;
            var grid = page.FindByName<RadDataGrid>("HSLGrid");
            AppHost.Click(page, "HSLDisableAll");

            AppHost.Click(page, "HSLLearn");
            await AppHost.Until(() => host.Top is LearnScanPage && host.Scanner != null);
            Assert.Equal(BarcodeScanningProvider.Scandit, SPOTApp.BarcodeScanningProvider);
            var known = grid.ItemsSource.Cast<BarcodeSymbology>().First();
            host.Scanner("1234", known.Name, known.Code);
            await AppHost.Until(() => grid.ItemsSource.Cast<BarcodeSymbology>().First().Enabled);
            await AppHost.Until(() => PopupNavigation.Instance.PopupStack.Count == 0, 5000);
            host.Scanner("1234", "dotcode", 0x40000000);
            await AppHost.Until(() => PopupNavigation.Instance.PopupStack.Count == 0, 5000);
            Assert.Single(grid.ItemsSource.Cast<BarcodeSymbology>(), s => s.Code == 0x40000000 && s.Enabled);
            Assert.Equal(2, grid.ItemsSource.Cast<BarcodeSymbology>().Count(s => s.Enabled));
        }

        [Fact]
        public async Task InventoryScan_SendsTheInvoice_AndShowsTheServersRefusal()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("Scan Inventory");
            await AppHost.Until(() => host.Top is InventoryScanPage);
            var page = host.Top;

            AppHost.Type(page, "InvoiceKey", "100203");
            AppHost.Click(page, "AddToSessionButton");
            await AppHost.Until(() => page.FindByName<Label>("ScanMessage").Text == "Scan Accepted. Check SPOT for results");
            Assert.Equal("Inventory", (string)host.Invoice("100203")["History"].AsArray().Last()["ProductionStatusName"]);

            AppHost.Type(page, "InvoiceKey", "999999");
            AppHost.Click(page, "AddToSessionButton");
            await AppHost.Until(() => page.FindByName<Label>("ScanMessage").Text?.Contains("Invoice not found") == true);
            Assert.Equal(Color.Red, page.FindByName<Label>("ScanMessage").TextColor);
        }

        [Fact]
        public async Task HSL_LooksUpTheItem_TakesAPhoto_AndSavesIt()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("HSL Photo");
            await AppHost.Until(() => host.Top is HSLScanPage);
            var scan = host.Top;

            AppHost.Type(scan, "HSLEntry", "H9999");
            AppHost.Click(scan, "HSLLookup");
            await AppHost.Until(() => AppHost.Named<Label>(scan, "HSLMessage").Text?.Contains("Item not found") == true);

            AppHost.Type(scan, "HSLEntry", "H0003");
            AppHost.Click(scan, "HSLLookup");
            await AppHost.Until(() => host.Top is HSLImageCapturePage page && page.FindByName<Image>("HSLImage").Source != null);
            var capture = host.Top;
            capture.FindByName<Editor>("ImageComments").Text = "Torn lining";
            AppHost.Click(capture, "SubmitImageButton");
            await host.Answer("Confirm", "Submit");

            await AppHost.Until(() => host.Top == scan);
            var saved = host.Server.Data["HSLImages"].AsArray().Single();
            Assert.Equal("17000000-0000-0000-0000-000000000003", (string)saved["ItemTrackingID"]);
            Assert.Equal("Torn lining", (string)saved["Comments"]);
            Assert.Equal("iVBORw==", (string)saved["ImageBase64"]);
        }

        [Fact]
        public async Task About_ClearsTheDatabase_AndLogsOut()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("About");
            await AppHost.Until(() => host.Top is AboutPage);

            AppHost.Click(host.Top, "ClearDatabaseButton");
            await host.Answer("Clear Database?", "Yes - Clear and Log out");
            await host.Answer("Database Cleared", "Close");
            Assert.IsType<LoginPage>(host.App.MainPage);
            Assert.Equal(DBResultStatus.NotFound, SPOTApp.DB.GetValue("LastLoginInfo").Status);
        }

        [Fact]
        public async Task About_Logout_ForgetsThePinAndTheLicense()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("About");
            await AppHost.Until(() => host.Top is AboutPage);

            AppHost.Click(host.Top, "LogoutButton");
            await AppHost.Until(() => host.App.MainPage is LoginPage);
            Assert.Null(SPOTApp.AppLicense);
            Assert.Equal("", SPOTApp.DB.GetValue<LoginInfo>("LastLoginInfo").Result.LoginPin);
            Assert.Equal("", SPOTApp.APIT.CurrentLoginInfo.LoginPin);
        }

        [Fact]
        public async Task RevokeLicense_RefusedByTheServer_KeepsTheLicense()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            var license = SPOTApp.AppLicense = new LicenseInfo { LicenseType = "T", LicenseStatus = "A", MaximumDurationDays = 14 };
            await host.Select("About");
            await AppHost.Until(() => host.Top is AboutPage);

            var revoke = host.Top.FindByName<RadButton>("RevokeLicenseButton");
            Assert.True(revoke.IsVisible);
            ((IButtonController)revoke).SendClicked();
            Assert.Contains("not licensed", await host.Popup("Could Not Revoke License"));
            Assert.Same(license, SPOTApp.AppLicense);
            Assert.IsType<AboutPage>(host.Top);
        }
    }
}
