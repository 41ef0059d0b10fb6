using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xunit;
using static SPOT.App.Core.APITChannel;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SPOT.App.Core.Tests
{
    /// <summary>Fills the seams the platform and the Forms app fill on a device; answers each popup with the action named in Answer.</summary>
    public class TestHost : IAppHandlers, ISecureStorage, ILicenseBackupHandler
    {
        public readonly Dictionary<string, string> Secure = new Dictionary<string, string>();
        public string BackupDeviceId;
        public LicenseInfo BackupLicense;
        public readonly List<string> Messages = new List<string>();
        public string Answer;
        public int Relogins;

        /// <summary>Points the app's data folder at a fresh temp dir, registers this host and starts the app.</summary>
        public static async Task<TestHost> StartAsync(string dataDir = null, TestHost host = null)
        {
            dataDir ??= Path.Combine(Path.GetTempPath(), "spotcore-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dataDir);
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", dataDir);
            host ??= new TestHost();
            SPOTApp.SecureStorage = host;
            SPOTApp.LicenseBackupHandler = host;
            SPOTApp.AppLicense = null;
            await SPOTApp.InitializeAsync();
            SPOTApp.RegisterAppHandlers(host);
            return host;
        }

        public Task DisplayMessageAsync(string caption, string message, IEnumerable<PopupAction> actions, bool isAlert = false)
        {
            Messages.Add($"{caption}: {message}");
            actions?.FirstOrDefault(a => Answer == null || a.Caption == Answer)?.Action?.Invoke();
            return Task.CompletedTask;
        }

        public Task DisplayInfoMessageAsync(string caption, string message, IEnumerable<PopupAction> actions) => DisplayMessageAsync(caption, message, actions);

        public Task SelectItemAsync(MasterDetailPage masterPage, string title, string listTitle, IEnumerable<SelectionItem> items, Func<string, Task> handler,
            bool isRoot = false, Func<bool> backHandler = null, Action hideHandler = null) => Task.CompletedTask;

        public Task<IDisposable> DisplayModalWaitAsync(string message) => Task.FromResult<IDisposable>(new MemoryStream());

        public Task ReloginAsync()
        {
            Relogins++;
            return Task.CompletedTask;
        }

        public Task<string> GetAsync(string key) => Task.FromResult(Secure.TryGetValue(key, out var v) ? v : null);

        public Task SetAsync(string key, string value)
        {
            Secure[key] = value;
            return Task.CompletedTask;
        }

        public string RetrieveDeviceId() => BackupDeviceId;
        public void SaveDeviceId(string deviceId) => BackupDeviceId = deviceId;
        public LicenseInfo RetrieveLicense() => BackupLicense;
        public void SaveLicense(LicenseInfo license) => BackupLicense = license;
    }
}
