using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Xamarin.Forms;
using static SPOT.App.Core.APITChannel;

namespace SPOT.App.Core
{
    /// <summary>What the core asks of the front end (the Forms app registers its AppHandlers).</summary>
    public interface IAppHandlers
    {
        Task DisplayMessageAsync(string caption, string message, IEnumerable<PopupAction> actions, bool isAlert = false);
        Task DisplayInfoMessageAsync(string caption, string message, IEnumerable<PopupAction> actions);
        Task SelectItemAsync(MasterDetailPage masterPage, string title, string listTitle, IEnumerable<SelectionItem> items, Func<string, Task> handler,
            bool isRoot = false, Func<bool> backHandler = null, Action hideHandler = null);
        Task<IDisposable> DisplayModalWaitAsync(string message);
        Task ReloginAsync();
    }

    /// <summary>Camera scanning, filled by the platform.</summary>
    public interface IScanditHandler
    {
        void InjectIntoPage(StackLayout parent, SymbologySet symbologySet);
        Task StartScanning(Action<string, string, int> completionHandler);
        void StopScanning();
        void PauseScanning();
        void ResumeScanning();
    }

    /// <summary>Keeps the device id and the licence where they outlive the app's own storage, filled by the platform.</summary>
    public interface ILicenseBackupHandler
    {
        string RetrieveDeviceId();
        void SaveDeviceId(string deviceId);
        LicenseInfo RetrieveLicense();
        void SaveLicense(LicenseInfo license);
    }

    public class OSInfoHandler
    {
    }

    /// <summary>The durable key store the core needs; on a device it is Xamarin.Essentials' SecureStorage, elsewhere the host fills it.</summary>
    public interface ISecureStorage
    {
        Task<string> GetAsync(string key);
        Task SetAsync(string key, string value);
    }

    public class EssentialsSecureStorage : ISecureStorage
    {
        public Task<string> GetAsync(string key) => Xamarin.Essentials.SecureStorage.GetAsync(key);
        public Task SetAsync(string key, string value) => Xamarin.Essentials.SecureStorage.SetAsync(key, value);
    }
}
