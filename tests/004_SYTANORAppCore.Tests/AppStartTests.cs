using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Xunit;

namespace SPOT.App.Core.Tests
{
    public class AppStartTests
    {
        [Fact]
        public async Task InitializeAsync_ReadsBuildInfo_CreatesDefaultSettings_AndDeviceId()
        {
            var host = await TestHost.StartAsync();

            Assert.Equal("http://127.0.0.1:5099/", SPOTApp.BuildInfo.APIURL);
            Assert.Equal(SPOTApp.BuildInfo.Version, SPOTApp.Version);
            Assert.NotEqual(DateTime.MinValue, SPOTApp.InternalVersionDate);
            Assert.Equal("", SPOTApp.ScanditKey);
            Assert.NotNull(SPOTApp.APIT);

            var saved = SPOTApp.DB.GetValue<SPOTTracSettings>(DBKeys.SYTANORTracSettings);
            Assert.Equal(DBResultStatus.Success, saved.Status);
            Assert.Equal(SPOTTracSettings.GetDefaultSymbologySettings().Select(s => s.Code), saved.Result.InvoiceSymbologies.Select(s => s.Code));
            Assert.True(SPOTApp.AppSettings.LargeScanButtonEnabled);

            Assert.True(Guid.TryParse(SPOTApp.DeviceKey, out _));
            Assert.Equal(SPOTApp.DeviceKey, host.Secure[SPOTApp.DeviceIdKey]);
            Assert.Equal(SPOTApp.DeviceKey, host.BackupDeviceId);
        }

        [Fact]
        public async Task DeviceId_ComesFromSecureStorage_ElseFromTheLicenceBackup()
        {
            var dir = Path.Combine(Path.GetTempPath(), "spotcore-" + Guid.NewGuid().ToString("N"));
            var host = await TestHost.StartAsync(dir);
            var id = SPOTApp.DeviceKey;

            // The backup lost it: it is written back from secure storage.
            host.BackupDeviceId = null;
            await TestHost.StartAsync(dir, host);
            Assert.Equal(id, SPOTApp.DeviceKey);
            Assert.Equal(id, host.BackupDeviceId);

            // Secure storage lost it (app reinstalled): the backup's id is kept.
            var reinstalled = new TestHost { BackupDeviceId = id };
            await TestHost.StartAsync(null, reinstalled);
            Assert.Equal(id, SPOTApp.DeviceKey);
        }

        [Fact]
        public async Task Settings_SavedAsTheSettingsPageSavesThem_AreLoadedAtTheNextStart()
        {
            var dir = Path.Combine(Path.GetTempPath(), "spotcore-" + Guid.NewGuid().ToString("N"));
            await TestHost.StartAsync(dir);
            var settings = SPOTApp.AppSettings.DeepClone();
            settings.ContinuousScanMode = true;
            settings.HoldToScan = true;
            settings.BagSymbologies[0].Enabled = false;
            settings.HSLSymbologies.Add(new BarcodeSymbology("Codabar", 0x4000, 3, 20, true, false));
            await SPOTApp.DB.SetValueAsync("SPOTTracSettings", settings);

            await TestHost.StartAsync(dir);

            Assert.True(SPOTApp.AppSettings.ContinuousScanMode);
            Assert.False(SPOTApp.AppSettings.HoldToScan);
            Assert.False(SPOTApp.AppSettings.BagSymbologies[0].Enabled);
            Assert.Equal(0x4000, SPOTApp.AppSettings.HSLSymbologies.Last().Code);
        }

        [Fact]
        public async Task Settings_Unreadable_AreReplacedByDefaults_AndMissingCodesAreFilledIn()
        {
            var dir = Path.Combine(Path.GetTempPath(), "spotcore-" + Guid.NewGuid().ToString("N"));
            await TestHost.StartAsync(dir);
            await SPOTApp.DB.SetValueAsync("SPOTTracSettings", "not json");
            await TestHost.StartAsync(dir);
            Assert.Equal(SPOTTracSettings.GetDefaultSymbologySettings().Count, SPOTApp.AppSettings.InvoiceSymbologies.Count);

            var settings = SPOTApp.AppSettings.DeepClone();
            foreach (var s in settings.InvoiceSymbologies.Concat(settings.HSLSymbologies).Concat(settings.BagSymbologies))
                s.Code = 0;
            await SPOTApp.DB.SetValueAsync("SPOTTracSettings", settings);
            await TestHost.StartAsync(dir);

            var expected = SPOTTracSettings.GetDefaultSymbologySettings().Select(s => s.Code);
            Assert.Equal(expected, SPOTApp.AppSettings.BagSymbologies.Select(s => s.Code));
            Assert.Equal(expected, SPOTApp.DB.GetValue<SPOTTracSettings>("SPOTTracSettings").Result.HSLSymbologies.Select(s => s.Code));
        }
    }
}
