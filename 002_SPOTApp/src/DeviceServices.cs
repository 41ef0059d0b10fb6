using System.Threading.Tasks;

namespace SPOT.App
{
    /// <summary>
    /// The device features the pages use; on a device they are Xamarin.Essentials', elsewhere the host fills them.
    /// </summary>
    public interface IDeviceServices
    {
        bool KeepScreenOn { get; set; }
        void Vibrate();
        Task OpenAsync(string uri);
    }

    public static class DeviceServices
    {
        public static IDeviceServices Current { get; set; } = new EssentialsDeviceServices();
    }

    public class EssentialsDeviceServices : IDeviceServices
    {
        public bool KeepScreenOn
        {
            get { return Xamarin.Essentials.DeviceDisplay.KeepScreenOn; }
            set { Xamarin.Essentials.DeviceDisplay.KeepScreenOn = value; }
        }

        public void Vibrate() => Xamarin.Essentials.Vibration.Vibrate();

        public Task OpenAsync(string uri) => Xamarin.Essentials.Launcher.OpenAsync(uri);
    }
}
