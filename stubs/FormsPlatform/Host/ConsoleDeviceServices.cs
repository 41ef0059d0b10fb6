// Part of the staff app's example hosts (this one and 003's Android host, which compiles this file too): the device's screen,
// vibrator and browser, which Xamarin.Essentials reaches only on a device, reported on the console.
using System;
using System.Threading.Tasks;
using SPOT.App;

namespace FormsPlatform.Host
{
    /// <summary>The device's screen, vibrator and browser, reported on the console.</summary>
    class ConsoleDeviceServices : IDeviceServices
    {
        public bool KeepScreenOn { get; set; }

        public void Vibrate() => Console.WriteLine("(vibrates)");

        public Task OpenAsync(string uri)
        {
            Console.WriteLine($"Open {uri}");
            return Task.CompletedTask;
        }
    }
}
