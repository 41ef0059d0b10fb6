using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using SQLite;
using Xunit;

namespace SPOT.Mobile.Client.Core.Tests
{
    /// <summary>
    /// Test platform: what a device's IAppPlatformHandler hands the app, with the SQLite file in a temp folder.
    /// </summary>
    public class TestPlatformHandler : IAppPlatformHandler, ILog, IUIAlertWindow, ISQLiteConnectionProvider, IHttpWebRequestFactory
    {
        private readonly string _dbPath;
        private SQLiteConnection _connection;

        public TestPlatformHandler(string dbPath)
        {
            _dbPath = dbPath;
        }

        public ILog GetLogger() => this;
        public IUIAlertWindow GetAlerter() => this;
        public ISQLiteConnectionProvider GetSQLiteDBConnectionProvider() => this;
        public IHttpWebRequestFactory GetHTTPWebRequestFactory() => this;
        public string GetUserAgent() => "Android VELRENIA 3.0";
        public string GetOSDescription() => "Android";
        public string GetLanguageCode() => "en";
        public string GetCountryCode() => "US";
        public ImageScalingFactor GetImageScalingFactor() => ImageScalingFactor.Medium;
        public Task<OperationResult<bool>> InitializeAppOnPlatformAsync() =>
            Task.FromResult(new OperationResult<bool> { Status = ResultStatus.OK, Result = true });

        public SQLiteConnection GetConnection() => _connection ?? (_connection = new SQLiteConnection(_dbPath));
        public HttpWebRequest Create(string url) => WebRequest.CreateHttp(url);

        public void Info(string message) { }
        public void Error(string message) { }
        public void ShowToast(string message, object context = null) { }
        public void ShowMessage(string title, string message, object context = null, object parent = null) { }
        public void ShowErrorMessage(string message, object context = null) { }
    }

    /// <summary>
    /// One VELRENIAApp per test run, started the way the Android host starts it.
    /// </summary>
    public class AppFixture : IDisposable
    {
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "spot008-" + Guid.NewGuid().ToString("N"));
        public OperationResult<VELRENIAApp> Start { get; }
        public VELRENIAApp App => Start.Result;
        public AppSettings Settings => (AppSettings)App.Settings;
        public DB DB => DB.Instance(App.SQLiteDBConnectionProvider);

        public AppFixture()
        {
            Directory.CreateDirectory(Folder);
            Start = AppFramework.App.GetAppAsync<VELRENIAApp>(new TestPlatformHandler(Path.Combine(Folder, "database.sqlite3"))).GetAwaiter().GetResult();
        }

        private SPOTServer.Server _server;
        private string _serverRoot;

        /// <summary>
        /// The SPOT API stand-in on a free port of this machine, with the app's clients pointed at it.
        /// </summary>
        public SPOTServer.Server Server
        {
            get
            {
                lock (this)
                {
                    if (_server == null)
                    {
                        var probe = new TcpListener(IPAddress.Loopback, 0);
                        probe.Start();
                        var port = ((IPEndPoint)probe.LocalEndpoint).Port;
                        probe.Stop();
                        _server = SPOTServer.Server.Start(port);
                        _serverRoot = $"http://127.0.0.1:{port}";
                    }
                    App.SPOTAPIClient.QRequestAPIURL = _serverRoot + "/q";
                    App.SPOTAPIClient.AccountKey = _server.Data["Account"]["AccountKey"].ToString();
                    App.SPOTAPIClient.SecurityID = _server.Data["Account"]["SecurityID"].ToString();
                    App.ClearentAPIClient.APIRootURL = _serverRoot;
                    return _server;
                }
            }
        }

        public void Dispose()
        {
            _server?.Dispose();
            App?.SQLiteDBConnectionProvider.GetConnection().Close();
            try { Directory.Delete(Folder, true); } catch (IOException) { }
        }
    }

    [CollectionDefinition(Name)]
    public class AppCollection : ICollectionFixture<AppFixture>
    {
        public const string Name = "VELRENIAApp";
    }
}
