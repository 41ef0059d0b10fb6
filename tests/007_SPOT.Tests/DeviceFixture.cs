using System;
using System.IO;
using System.Linq;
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
        /// A fresh start of the app from the launcher, logged out unless a test logs in.
        /// </summary>
        public void Launch()
        {
            Device.Reset();
            Device.Run(() => App.Services.Storage.ClearLocalStorage());
            Device.Launch();
        }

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
