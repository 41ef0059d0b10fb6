using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text.Json.Nodes;
using System.Threading.Tasks;
using Rg.Plugins.Popup.Services;
using SPOT.App.Core;
using SPOT.App.Views;
using SPOT.App.Views.LoginPage;
using Xamarin.Forms;
using Xunit;
using static SPOT.App.Core.APITChannel;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SPOT.App.Tests
{
    /// <summary>
    /// Runs the staff app on the Forms platform stand-in against a server stand-in of its own, and plays the device:
    /// secure storage, screen, vibrator, camera and camera scanner.
    /// </summary>
    public sealed class AppHost : IDisposable, ISecureStorage, IDeviceServices, IScanditHandler
    {
        public const string AccountKey = "LOCAL-ACCOUNT-KEY";
        public readonly Dictionary<string, string> Secure = new Dictionary<string, string>();
        public bool KeepScreenOn { get; set; }
        public int Vibrations;
        public Action<string, string, int> Scanner;
        public SPOTServer.Server Server;
        public App App;
        string dataDir;

        static AppHost()
        {
            FormsPlatform.Platform.Init();
        }

        /// <summary>Starts a fresh server and a fresh install of the app (on the Forms platform stand-in, or through the given launch), as far as its login page.</summary>
        public static async Task<AppHost> StartAsync(Func<App> launch = null)
        {
            var dir = Path.Combine(Path.GetTempPath(), "spotapp-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", dir);

            var host = new AppHost { dataDir = dir };
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            host.Server = SPOTServer.Server.Start(port);

            SPOTApp.SecureStorage = host;
            DeviceServices.Current = host;
            SPOTApp.ScanditHandler = null;
            SPOTApp.AppLicense = null;
            SPOTApp.CurrentStore = null;
            SPOTApp.CurrentStoreSettings = null;
            SPOTApp.CurrentSession.Clear();
            await PopupNavigation.Instance.PopAllAsync(false);
            Plugin.Media.MediaImplementation.Camera = () => new MemoryStream(new byte[] { 0x89, 0x50, 0x4E, 0x47 });

            if (launch != null)
                host.App = launch();
            else
                FormsPlatform.Platform.LoadApplication(host.App = new App());
            await Until(() => host.App.MainPage is LoginPage);
            // The app's build info names 127.0.0.1:5099; this run's server listens on a port of its own.
            SPOTApp.APIT = new APITChannel($"http://127.0.0.1:{port}/");
            SPOTApp.BarcodeScanningProvider = BarcodeScanningProvider.ZXing;
            return host;
        }

        /// <summary>Logs in to the account as the given user, behind the licence check (the server stand-in refuses every licence), as far as the PIN page.</summary>
        public async Task<Page> LoginBehindLicenseAsync(string user = "ann", string password = "Counter1")
        {
            var vm = (LoginPageViewModel)App.MainPage.BindingContext;
            vm.AccountKey = AccountKey;
            vm.Username = user;
            vm.Password = password;
            SPOTApp.AppLicense = new LicenseInfo { LicenseType = "-", LicenseStatus = "A" };
            vm.LoginCommand.Execute(null);
            await Until(() => Top is Views.PIN.LoginWithPINPage);
            return Top;
        }

        /// <summary>Types the PIN on the PIN pad and enters it.</summary>
        public static void EnterPin(Page pinPage, string pin)
        {
            foreach (var digit in pin)
                Click(pinPage, "X" + digit);
            Click(pinPage, "EnterButton");
        }

        /// <summary>Logs in with the PIN and picks the store, as far as the menu.</summary>
        public async Task<MainPage> LoginToMenuAsync(string store = "1 - Main Street")
        {
            EnterPin(await LoginBehindLicenseAsync(), "1234");
            await Until(() => Top is ItemsPage items && items.Title == "Select Store");
            await Select(store);
            await Until(() => Top is ItemsPage items && items.Title.StartsWith("Store"));
            return (MainPage)App.MainPage;
        }

        /// <summary>The page on screen under the popups.</summary>
        public Page Top
        {
            get
            {
                var page = App.MainPage;
                if (page is MasterDetailPage shell)
                    page = shell.Detail;
                return page is NavigationPage nav ? nav.CurrentPage : page;
            }
        }

        /// <summary>Picks the row of the list page on screen with that text.</summary>
        public async Task Select(string text)
        {
            var list = ((ItemsPage)Top).FindByName<ListView>("ItemsListView");
            var item = list.ItemsSource.Cast<SelectionItem>().First(i => i.Text == text);
            list.SelectedItem = item;
            await Task.Delay(20);
        }

        /// <summary>Waits for the popup with that caption and returns its message.</summary>
        public async Task<string> Popup(string caption)
        {
            await Until(() => Popups().Any(p => Texts(p).FirstOrDefault() == caption));
            return Texts(Popups().Last(p => Texts(p).FirstOrDefault() == caption)).ElementAtOrDefault(1);
        }

        /// <summary>Taps the button of the top popup.</summary>
        public async Task Answer(string caption, string button)
        {
            await Popup(caption);
            var popup = Popups().Last(p => Texts(p).FirstOrDefault() == caption);
            ((IButtonController)All<Button>(popup).First(b => b.Text == button)).SendClicked();
            await Task.Delay(20);
        }

        public static IEnumerable<Page> Popups() => PopupNavigation.Instance.PopupStack.Where(p => p is Views.MessagePopup.MessagePopupPage || p is Views.MessagePopup.MessagePopupInfoPage);

        static IEnumerable<string> Texts(Element e) => All<Label>(e).Select(l => l.Text);

        /// <summary>The elements of a type under an element, in order.</summary>
        public static IEnumerable<T> All<T>(Element root)
        {
            foreach (var child in ((IElementController)root).LogicalChildren)
            {
                if (child is T t)
                    yield return t;
                foreach (var d in All<T>(child))
                    yield return d;
            }
        }

        public static T Named<T>(Element root, string id) where T : Element =>
            Xamarin.Forms.Internals.NameScope.GetNameScope(root)?.FindByName(id) as T ?? All<T>(root).First(e => e.AutomationId == id);

        public static void Click(Element root, string id) => ((IButtonController)Named<Button>(root, id)).SendClicked();

        public static void Type(Element root, string id, string text) => Named<InputView>(root, id).Text = text;

        public static async Task Until(Func<bool> condition, int timeoutMs = 10000)
        {
            var end = DateTime.UtcNow.AddMilliseconds(timeoutMs);
            while (!condition())
            {
                if (DateTime.UtcNow > end)
                    throw new TimeoutException("The app did not get there in time. Popups: " + string.Join(" | ", Popups().Select(p => string.Join(": ", Texts(p)))));
                await Task.Delay(10);
            }
        }

        /// <summary>A tap on a view.</summary>
        public static async Task Tap(View view)
        {
            ((TapGestureRecognizer)view.GestureRecognizers[0]).SendTapped(view);
            await Task.Delay(20);
        }

        /// <summary>An invoice of the server's data.</summary>
        public JsonObject Invoice(string key) => Server.Data["Invoices"].AsArray().First(i => (string)i["InvoiceKey"] == key).AsObject();

        public Task<string> GetAsync(string key) => Task.FromResult(Secure.TryGetValue(key, out var v) ? v : null);

        public Task SetAsync(string key, string value)
        {
            Secure[key] = value;
            return Task.CompletedTask;
        }

        public void Vibrate() => Vibrations++;

        public Task OpenAsync(string uri) => Task.CompletedTask;

        public void InjectIntoPage(StackLayout parent, SymbologySet symbologySet) { }

        public Task StartScanning(Action<string, string, int> completionHandler)
        {
            Scanner = completionHandler;
            return Task.CompletedTask;
        }

        public void StopScanning() => Scanner = null;
        public void PauseScanning() { }
        public void ResumeScanning() { }

        public void Dispose()
        {
            Server.Dispose();
            Directory.Delete(dataDir, true);
        }
    }
}
