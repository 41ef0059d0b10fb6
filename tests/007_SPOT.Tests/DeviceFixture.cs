using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.Json.Nodes;
using System.Net;
using System.Net.Sockets;
using AndroidDevice;
using SPOT.Mobile.Client.Android.UI.Intro;
using SPOT.Mobile.Client.Core;
using Xunit;

// One device, one app and one server for the whole run: the app object is process-wide, as on a phone.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SPOT.Mobile.Client.Android.Tests
{
    /// <summary>
    /// The customer app installed on the stand-in device, talking to the server stand-in on a free port of this machine.
    /// </summary>
    public class DeviceFixture : IDisposable
    {
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "spot007-" + Guid.NewGuid().ToString("N"));
        public Device Device { get; }
        public SPOTServer.Server Server { get; }
        public VELRENIAApp App => AndroidApp.VELRENIAApp;

        public DeviceFixture()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Server = SPOTServer.Server.Start(port);
            Device = new Device(typeof(QuickSplashActivity).Assembly, Folder);
            Device.Start(launch: false);
            // The app's build info names 127.0.0.1:5099; this run's server listens on a port of its own.
            Device.Run(() => AndroidApp.GetApp()).GetAwaiter().GetResult();
            App.BuildInfo.APIURL = $"http://127.0.0.1:{port}/";
            App.InitializeAPIClients();
            App.ClearentAPIClient.APIRootURL = $"http://127.0.0.1:{port}";
        }

        /// <summary>
        /// A fresh start of the app from the launcher with nobody logged in: the menu's log out (a test may have left a customer
        /// logged in), no cached data, no remember-me storage.
        /// </summary>
        public void Launch()
        {
            Device.Reset();
            Device.Run(async () =>
            {
                await App.Services.Customer.Logout(App.Context.AppInstance.AppID);
                App.SPOTAPIManager.ClearCache();
                App.Services.Storage.ClearLocalStorage();
            }).GetAwaiter().GetResult();
            Device.Launch();
        }

        /// <summary>
        /// Logs in as the login screen does with "remember me" (the credentials stay on the device), then starts from the launcher.
        /// </summary>
        public void LogIn(string email, string password)
        {
            Device.Reset();
            Device.Run(async () =>
            {
                var storage = App.Services.Storage;
                storage.ClearLocalStorage();
                var local = storage.GetLocalStorage();
                local.RememberMe = local.SkipWelcome = true;
                local.EmailAddress = email;
                local.Password = password;
                storage.SaveLocalStorage(local);
                await App.Services.Customer.Login(email, password);
            }).GetAwaiter().GetResult();
            Device.Launch();
        }

        /// <summary>
        /// The server's data as it was before the step, whatever the step changed.
        /// </summary>
        public void Restoring(Action step)
        {
            var saved = Server.Data.DeepClone().AsObject();
            try
            {
                step();
            }
            finally
            {
                foreach (var key in Server.Data.Select(p => p.Key).ToList())
                {
                    Server.Data[key] = saved[key]?.DeepClone();
                }
            }
        }

        /// <summary>
        /// Closes the dialogs over the screen (the back key), saying what their titles were.
        /// </summary>
        public List<string> CloseDialogs()
        {
            var titles = new List<string>();
            for (int i = 0; i < 9 && Device.TopDialog != null; i++)
            {
                titles.Add(Text("dialog_title") ?? Text("title"));
                Device.Back();
            }
            return titles;
        }

        /// <summary>
        /// The dialog with this title on top: home's checks open theirs in the order the server's answers come, so the ones over
        /// it are closed (the back key).
        /// </summary>
        public void DialogOnTop(string title)
        {
            for (int i = 0; i < 9 && Device.TopDialog != null && Text("dialog_title") != title; i++)
            {
                Device.Back();
            }
        }

        /// <summary>
        /// A customer's record on the server, by e-mail address or id.
        /// </summary>
        public JsonObject Customer(string emailOrId) => Server.Data["Customers"].AsArray().OfType<JsonObject>()
            .FirstOrDefault(c => (string)c["EmailAddress"] == emailOrId || (string)c["CustomerID"] == emailOrId);

        public string Screen => Device.Describe();
        public string Text(string id, int occurrence = 0) => (Device.Find(id, occurrence) as global::Android.Widget.TextView)?.Text;

        public void Dispose()
        {
            Device.Reset();
            Server.Dispose();
            try { Directory.Delete(Folder, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }
    }

    [CollectionDefinition(Name)]
    public class DeviceCollection : ICollectionFixture<DeviceFixture>
    {
        public const string Name = "Device";
    }
}
