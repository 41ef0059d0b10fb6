// Stand-in for the Android system's part in starting the staff app: it creates MainActivity, drives its lifecycle and shows which page the app opens.
using System;
using System.Threading.Tasks;
using SPOT.App.Core;

namespace SPOT.App.Android.Host
{
    public static class Program
    {
        // Xamarin.Essentials' secure storage needs a device: keep the app's durable keys in the stand-in's preferences.
        class PreferencesStorage : ISecureStorage
        {
            readonly global::Android.Content.ISharedPreferences prefs =
                global::Android.App.Application.Context.GetSharedPreferences("securestorage", global::Android.Content.FileCreationMode.Private);

            public Task<string> GetAsync(string key) => Task.FromResult(prefs.GetString(key, null));
            public Task SetAsync(string key, string value)
            {
                prefs.Edit().PutString(key, value).Commit();
                return Task.CompletedTask;
            }
        }

        static async Task<int> Main()
        {
            var activity = Start();
            for (int i = 0; i < 1200 && Xamarin.Forms.Application.Current?.MainPage == null; i++)
            {
                await Task.Delay(50);
            }
            var page = Xamarin.Forms.Application.Current?.MainPage;
            Console.WriteLine(page == null ? "The app showed no page." : $"The app shows {page.GetType().FullName}. Press Enter to stop.");
            Console.ReadLine();
            activity.PerformPause();
            activity.PerformStop();
            activity.PerformDestroy();
            return page == null ? 1 : 0;
        }

        // The device's part before the app runs, then MainActivity created, started and resumed.
        public static MainActivity Start()
        {
            SPOTApp.SecureStorage = new PreferencesStorage();
            DeviceServices.Current = new FormsPlatform.Host.ConsoleDeviceServices();
            var activity = new MainActivity();
            activity.PerformCreate(null);
            activity.PerformStart();
            activity.PerformResume();
            return activity;
        }
    }
}
