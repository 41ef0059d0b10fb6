using System;
using System.Linq;
using System.Text.Json.Nodes;
using System.Threading.Tasks;
using SPOT.App.Core;
using SPOT.App.Views;
using SPOT.App.Views.OrderList;
using SPOT.App.Views.PriceLater;
using SPOT.App.Views.Scan;
using Telerik.XamarinForms.DataGrid;
using Telerik.XamarinForms.Input;
using Xamarin.Forms;
using Xunit;
using ZXing.Net.Mobile.Forms;

namespace SPOT.App.Tests
{
    public class ScanTests
    {
        /// <summary>Opens a process step from the menu, then the step's own picker when it has one.</summary>
        static async Task<ScanPage> OpenStepAsync(AppHost host, string step, string pick = null)
        {
            await host.Select("Processing Step");
            await AppHost.Until(() => host.Top is ItemsPage items && items.Title == "Select Processing Step");
            await host.Select(step);
            if (pick != null)
            {
                await AppHost.Until(() => host.Top is ItemsPage items && items.Title != "Select Processing Step");
                await host.Select(pick);
            }
            await AppHost.Until(() => host.Top is ScanPage);
            return (ScanPage)host.Top;
        }

        /// <summary>Enters an invoice (and a location, when the page asks for one) by hand; the scan page commits it when it shows again.</summary>
        static async Task ManualEntryAsync(AppHost host, ScanPage page, string invoice, string location = null)
        {
            await AppHost.Tap(page.FindByName<Label>("ManualEntry"));
            await AppHost.Until(() => host.Top is ManualEntryPage);
            var entry = host.Top;
            AppHost.Type(entry, "ManualInvoice", invoice);
            if (location != null)
                AppHost.Type(entry, "ManualLocation", location);
            AppHost.Click(entry, "ManualSubmit");
        }

        static async Task AcceptedAsync(AppHost host)
        {
            await AppHost.Until(() => host.Top is ContentPage page && AppHost.All<Label>(page).Any(l => l.Text == "Scan Accepted"));
            AppHost.All<Button>(host.Top).Single(b => b.Text == "OK").SendClicked();
            await AppHost.Until(() => host.Top is ScanPage);
        }

        [Fact]
        public async Task Rack_ScansAnInvoiceThenALocation_AndCommits_ThenTheOrderListShowsIt()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("Rack Orders");
            await AppHost.Until(() => host.Top is ScanPage);
            var page = (ScanPage)host.Top;
            var camera = AppHost.All<ZXingScannerView>(page).Single();

            ((IButtonController)page.FindByName<Button>("ScanButton")).SendClicked();
            await AppHost.Until(() => camera.OnBarcodeSeen(new ZXing.Result(".MAIN100202", null, null, ZXing.BarcodeFormat.CODE_128)));
            await AppHost.Until(() => page.FindByName<Label>("InvoiceKeyLabel").Text == "100202");
            await AppHost.Until(() => camera.OnBarcodeSeen(new ZXing.Result("42", null, null, ZXing.BarcodeFormat.CODE_128)), 3000);

            await AcceptedAsync(host);
            Assert.Equal("0042", (string)host.Invoice("100202")["RackLocation"]);
            Assert.Equal(129, (int)host.Invoice("100202")["CurrentStatusID"]);
            Assert.Equal("100202 - 0042", page.FindByName<Label>("LastInvoiceLabel").Text);
            Assert.True(host.KeepScreenOn);
            Assert.True(host.Vibrations >= 2);

            await AppHost.Tap(page.FindByName<Label>("InvoiceListButton"));
            await AppHost.Until(() => host.Top is OrderListPage);
            var grid = host.Top.FindByName<RadDataGrid>("grid");
            var scanned = grid.ItemsSource.Cast<ScannedInvoice>().Single();
            Assert.Equal(("100202", "0042", "Rack"), (scanned.InvoiceKey, scanned.RackLocation, scanned.ProcessingStep));
            grid.SelectItem(scanned);
            Assert.Equal("Show detail for 100202\r\nAt location 0042", await host.Popup("Order Selected"));
        }

        [Fact]
        public async Task Rack_RefusesABagTagWhereAnInvoiceOrLocationIsExpected()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("Rack Orders");
            await AppHost.Until(() => host.Top is ScanPage);
            var camera = AppHost.All<ZXingScannerView>(host.Top).Single();
            ((IButtonController)host.Top.FindByName<Button>("ScanButton")).SendClicked();

            await AppHost.Until(() => camera.OnBarcodeSeen(new ZXing.Result("^123", null, null, ZXing.BarcodeFormat.CODE_128)));
            Assert.Equal("Location or invoice scan is invalid.", await host.Popup("Invalid Scan"));
            Assert.Empty(SPOTApp.CurrentSession);
        }

        [Fact]
        public async Task Rack_ModeList_ShowsEachMode_AndATapSelectsIt()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            await host.Select("Rack Orders");
            await AppHost.Until(() => host.Top is ScanPage);
            var page = (ScanPage)host.Top;
            var rows = ((ITemplatedItemsView<Cell>)page.FindByName<ListView>("ItemsListView")).TemplatedItems.Select(c => ((ViewCell)c).View).ToList();

            Assert.Equal(new[] { "Manual Scan", "Auto Scan", "Auto Preset" }, rows.Select(r => AppHost.All<Label>(r).First().Text));
            await AppHost.Tap(rows[1]);
            Assert.Equal((ScanMode.RackAutoScan, "Auto Scan"), (page.ScanMode, page.FindByName<Label>("HeaderLabel").Text));
        }

        [Fact]
        public async Task ProcessStep_ManualEntry_Commits_AndAskedForThePriceLaterItems_ValidatesThePrices()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            var page = await OpenStepAsync(host, "Cleaning");

            await ManualEntryAsync(host, page, "");
            Assert.Equal("Please enter an invoice and a location.", AppHost.Named<Label>(host.Top, "ManualMessage").Text);
            AppHost.Type(host.Top, "ManualInvoice", "100201");
            AppHost.Click(host.Top, "ManualSubmit");

            await AppHost.Until(() => host.Top is PriceLaterPage);
            Assert.Equal("Cleaning", (string)host.Invoice("100201")["ProductionStatusName"]);
            var pricing = host.Top;
            var price = AppHost.All<RadEntry>(pricing).Single();
            price.Text = "12,x";
            await ((PriceLaterPage)pricing).SubmitChanges();
            Assert.Equal("One or more prices are invalid. Please re-enter", pricing.FindByName<Label>("ScanMessage").Text);

            price.Text = "12.50";
            await ((PriceLaterPage)pricing).SubmitChanges();
            await AppHost.Until(() => host.Top is ScanPage);
            var item = host.Invoice("100201")["Items"].AsArray().Single(i => (string)i["HSL"] == "H0002");
            Assert.Equal("12.50", (string)item["Price"]);
            Assert.False((bool)item["PriceLater"]);
        }

        [Fact]
        public async Task Wholesale_CommitsTheInvoiceToTheChosenWholesaler_WarningWhenItWasRackedTwice()
        {
            using var host = await AppHost.StartAsync();
            host.Invoice("100202")["History"] = JsonNode.Parse("[{\"InternalStatusID\":129},{\"InternalStatusID\":129}]");
            await host.LoginToMenuAsync();
            var page = await OpenStepAsync(host, "To Wholesale", "Valley Wholesale");

            await ManualEntryAsync(host, page, "100202");
            await host.Answer("WARNING - ALREADY SCANNED", "Close");
            await AcceptedAsync(host);
            var scanned = SPOTApp.CurrentSession.Single();
            Assert.Equal(("Wholesale", "Valley Wholesale"), (scanned.ProcessingStep, scanned.ProcessingStepSpecifier));
            Assert.Equal("To Wholesale", (string)host.Invoice("100202")["ProductionStatusName"]);
        }

        /// <summary>Starts the page's camera and shows it a barcode.</summary>
        static async Task ScanAsync(ScanPage page, string barcode)
        {
            ((IButtonController)page.FindByName<Button>("ScanButton")).SendClicked();
            var camera = AppHost.All<ZXingScannerView>(page).Single();
            await AppHost.Until(() => camera.OnBarcodeSeen(new ZXing.Result(barcode, null, null, ZXing.BarcodeFormat.CODE_128)));
        }

        [Fact]
        public async Task Route_CommitsTheScannedInvoiceOfTheStoreOnTheChosenRoute()
        {
            using var host = await AppHost.StartAsync();
            var route = host.Server.Data["Routes"].AsArray().First(r => (string)r["RouteStoreID"] == "5a000000-0000-0000-0000-000000000001");
            await host.LoginToMenuAsync();
            var page = await OpenStepAsync(host, "Delivery", (string)route["RouteName"]);

            await ScanAsync(page, ".MAIN100202");
            await AcceptedAsync(host);
            Assert.Equal((string)route["RouteID"], (string)host.Invoice("100202")["RouteID"]);
        }

        [Fact]
        public async Task SpecifiedStore_SwitchesTheStoreForTheScan_AndBackRestoresIt()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginToMenuAsync();
            var page = await OpenStepAsync(host, "Transfer", "2 - Lakeside");

            Assert.Equal("Lakeside", SPOTApp.CurrentStore.Name);
            Assert.Equal(SPOTApp.CurrentStore.InstanceID, SPOTApp.SessionAutoRenewSPAccountNodeID);
            await ScanAsync(page, ".MAIN100202");
            Assert.Equal("Invoice does not belong to current store", await host.Popup("Scan Error"));
            await host.Answer("Scan Error", "Continue");
            Assert.Empty(SPOTApp.CurrentSession);
            Assert.True(page.SendBackButtonPressed());
            await AppHost.Until(() => !(host.Top is ScanPage));
            Assert.Equal("Main Street", SPOTApp.CurrentStore.Name);
            Assert.Equal(SPOTApp.CurrentStore.InstanceID, SPOTApp.CurrentSPAccountNodeID);
        }
    }
}
