// Example host of the staff app on the Forms platform stand-in: it does the platform's part (init, new App(), start) and no more.
// The app talks to the server named in its build info (127.0.0.1:5099): start stubs/SPOTServer first.
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using SPOT.App;
using SPOT.App.Core;
using Xamarin.Forms;

namespace FormsPlatform.Host
{
    static class Program
    {
        static void Main()
        {
            Platform.Init();
            SPOTApp.SecureStorage = new MemorySecureStorage();
            DeviceServices.Current = new ConsoleDeviceServices();

            var app = new App();
            app.PropertyChanged += (s, e) =>
            {
                if (e.PropertyName == nameof(Application.MainPage))
                    Console.WriteLine($"Showing {app.MainPage?.GetType().FullName}");
            };
            Platform.LoadApplication(app);

            Console.WriteLine("The staff app runs; press Enter to send it to sleep and quit.");
            Console.ReadLine();
            app.SendSleep();
        }

        /// <summary>The device's secure storage, kept for this run only.</summary>
        class MemorySecureStorage : ISecureStorage
        {
            readonly Dictionary<string, string> values = new Dictionary<string, string>();

            public Task<string> GetAsync(string key) => Task.FromResult(values.TryGetValue(key, out var value) ? value : null);

            public Task SetAsync(string key, string value)
            {
                values[key] = value;
                return Task.CompletedTask;
            }
        }
    }
}
