/*
 * Static application hub. InitializeAsync has to run before the rest is used: it reads the
 * embedded build info, picks per-build scanner and telemetry keys, opens the local key/value
 * database, creates the API channel and diagnostics, loads or seeds the scanner settings, and
 * resolves a durable device ID. UI requests go to an IAppHandlers implementation that the front
 * end registers. Current store, user and settings are shared static fields, and the diagnostics
 * helpers read them to tag telemetry. Embedded resources are read through Resources, keyed by the
 * assembly name plus a relative path.
 */
using SPOT.AppFramework;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Net;
using System.IO;
using System.Threading.Tasks;
using static SPOT.App.Core.APITChannel;
using SYTANORApp = SPOT.App.Core.SPOTApp;
using SYTANORTracSettings = SPOT.App.Core.SPOTTracSettings;
using Xamarin.Essentials;
using Xamarin.Forms;
using Newtonsoft.Json;
using System.Reflection;
using Microsoft.ApplicationInsights;
using Microsoft.ApplicationInsights.DataContracts;
using Microsoft.ApplicationInsights.Extensibility;
using Plugin.DeviceInfo;
using Plugin.SimpleAudioPlayer;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;

#nullable enable

namespace SPOT.App.Core
{
    public class SPOTApp
    {
        public static string AppName { get; set; } = "Connect Mobile";

        /// <summary>
        /// Key under which the device ID is kept in SecureStorage.
        /// </summary>
        public static string DeviceIdKey { get; set; } = "SYTANOR.SYTANORTrac.DeviceID";

        public static DateTime InternalVersionDate;

        public static string Version { get; set; }

        /// <summary>
        /// Null until InitializeAsync creates it.
        /// </summary>
        public static DB DB;

        public static string ScanditKey;

        public static IScanditHandler? ScanditHandler;
        
        public static OSInfoHandler OSInfoHandler;
        
        public static ILicenseBackupHandler LicenseBackupHandler;

        /// <summary>
        /// Public and replaceable; InitializeAsync reads and writes the device ID through whatever
        /// instance is here when it runs.
        /// </summary>
        public static ISecureStorage SecureStorage = new EssentialsSecureStorage();

        /// <summary>
        /// Set at the end of InitializeAsync's device ID step, so DeviceKey stays null before that
        /// point.
        /// </summary>
        private static string CachedDeviceKey;
        public static string DeviceKey => CachedDeviceKey;

        /// <summary>
        /// Builds a JSON snapshot of the device on each read. A non-empty CurrentDeviceName takes
        /// the place of the platform's device name, and AppVersion reads BuildInfo, so this
        /// requires InitializeAsync to have run.
        /// </summary>
        public static string DeviceDetails
        {
            get
            {
                var di = CrossDeviceInfo.Current;
                return JsonConvert.SerializeObject(new
                {
                    DeviceName = (!String.IsNullOrEmpty(SYTANORApp.CurrentDeviceName)
                        ? SYTANORApp.CurrentDeviceName
                        : di.DeviceName),
                    Manufacturer = di.Manufacturer,
                    Model = di.Model,
                    OSVersion = di.Version,
                    AppName = AppName,
                    AppVersion = BuildInfo.Version
                });
            }
        }

        #region UI Helpers
        public static SYTANORAppDiagnostics Diagnostics { get; set; }

        /// <summary>
        /// Formats the build date as abbreviated weekday, abbreviated month, two-digit day and
        /// four-digit year.
        /// </summary>
        public static string VersionDateString => String.Format("{0:ddd, MMM dd, yyyy}", InternalVersionDate);

        /// <summary>
        /// True for a device name of exactly iPhone SE, or for any name containing TOUCH in any
        /// case; for example, a device named My Touch Unit gives true.
        /// </summary>
        public static bool IsSmallFormFactor
        {
            get
            {
                var di = CrossDeviceInfo.Current;
                if(di.DeviceName == "iPhone SE" || di.DeviceName.ToUpper().Contains("TOUCH"))
                {
                    return true;
                }
                return false;
            }
        }


        #endregion

        #region FRONT-END Abstractions
        /// <summary>
        /// Set through RegisterAppHandlers; every display, selection, wait and relogin call below
        /// is passed to it.
        /// </summary>
        private static IAppHandlers AppHandlers { get; set; }

        public static void RegisterAppHandlers(IAppHandlers handlers)
        {
            AppHandlers = handlers;
        }
        /// <summary>
        /// Maps a sound to an embedded wav file. Values without a mapping give null and nothing
        /// plays, and if Load returns false (for example when no resource stream is found) Play is
        /// skipped.
        /// </summary>
        public static void PlaySound(Sounds value)
        {
            string resource = value switch
            {
                Sounds.ScanBad => "scanbad.wav",
                Sounds.ScanOK => "scangood.wav",
                Sounds.ScanPriceLater => "scanpricelater.wav",
                Sounds.ScanAlert => "scanalert.wav",
                _ => null,
            };
            if (!String.IsNullOrEmpty(resource))
            {
                var player = CrossSimpleAudioPlayer.Current;
                if (player.Load(Resources.GetStream($"Resources.{resource}")))
                {
                    player.Play();
                }
            }
        }

        /// <summary>
        /// Passes title, message, actions and isAlert to the registered handler.
        /// </summary>
        public static async Task DisplayMessageAsync(string title, string message, IEnumerable<PopupAction> actions, bool isAlert = false, bool isDismissable = false)
        {
            await AppHandlers?.DisplayMessageAsync(title, message, actions, isAlert);
        }

        /// <summary>
        /// Wraps a single action in an array and uses the list overload.
        /// </summary>
        public static async Task DisplayMessageAsync(string title, string message, PopupAction action, bool isAlert = false)
        {
            await DisplayMessageAsync(title, message, new PopupAction[] { action }, isAlert);
        }

        public static async Task DisplayInfoMessage(string title, string message, IEnumerable<PopupAction> actions)
        {
            await AppHandlers?.DisplayInfoMessageAsync(title, message, actions);
        }

        /// <summary>
        /// Shows the message with a single Close button whose action is null.
        /// </summary>
        public static async Task DisplayMessageCloseNoAction(string title, string message, bool isAlert = false)
        {
            await AppHandlers?.DisplayMessageAsync(title, message, new PopupAction[] { new PopupAction("Close", null) }, isAlert);
        }

        /// <summary>
        /// Passes the selection request to the handler without awaiting it.
        /// </summary>
        public static void SelectItem(MasterDetailPage masterPage, string title, string listTitle, IEnumerable<SelectionItem> items, Func<string, Task> handler,
            bool isRoot = false, Func<bool> backHandler = null, Action hideHandler = null)
        {
            AppHandlers?.SelectItemAsync(masterPage, title, listTitle, items, handler, isRoot, backHandler, hideHandler);
        }

        /// <summary>
        /// The handler creates the wait indicator and returns it as an IDisposable; if no text is
        /// given, the default connecting message is used.
        /// </summary>
        public static async Task<IDisposable> DisplayModalWait(string message = "Connecting to Network...")
        {
            return await AppHandlers?.DisplayModalWaitAsync(message);
        }
        

        public static async Task ReloginAsync()
        {
            await AppHandlers?.ReloginAsync();
        }
        #endregion

        #region BACK-END API Channel
        /// <summary>
        /// When non-empty, replaces the platform device name in DeviceDetails.
        /// </summary>
        public static string CurrentDeviceName = string.Empty;
        public static BarcodeScanningProvider BarcodeScanningProvider = BarcodeScanningProvider.Scandit;
        public static APITChannel.LicensingTextElements LicensingTextElements = null;
        public static APITChannel.LicensedFeatures LicensedFeatures = null;
        public static APITChannel.LicenseInfo AppLicense = null;
        /// <summary>
        /// Starts as an empty list of scanned invoices that is shared for the whole app.
        /// </summary>
        public static List<ScannedInvoice> CurrentSession = new List<ScannedInvoice>();
        public static APITChannel APIT;
        #endregion

        public SPOTApp()
        {
        }

        /// <summary>
        /// The order of steps matters: BuildInfo must be loaded before the switch, before the
        /// Diagnostics constructor and before the API channel, and the settings row must exist
        /// before the symbology check below, which depends on the synchronous write.
        /// </summary>
        public static async Task InitializeAsync()
        {
            System.Net.ServicePointManager.DnsRefreshTimeout = 0;
            // Accepts a server certificate only when there are no policy errors at all.
            ServicePointManager.ServerCertificateValidationCallback = (s, cert, chain, sslPolicyErrors) => { return sslPolicyErrors == SslPolicyErrors.None; };
            // Allows up to 80 concurrent connections per endpoint.
            ServicePointManager.DefaultConnectionLimit = 80;
            ServicePointManager.Expect100Continue = true;

            // This line of code was determined to be required in order to force secure socket layer strength
            //      to a minimum of 'tls1.2'
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // Loaded from the embedded buildinfo.json; the switch below, the version, the API URL
            // and the diagnostics all depend on it.
            BuildInfo = JsonConvert.DeserializeObject<SPOT.AppFramework.BuildInfo>(Resources.GetString("Resources.buildinfo.json"));

            // Chooses keys by the upper-cased build identifier. A value matching none of the three
            // cases leaves ScanditKey and AppInsightsInstrumentationKey null and APICompatRevision
            // at 0.
            switch (BuildInfo.AppInstancePublishableLexicalKey.ToUpper() ?? "")
            {
                case "COM.SYTANOR.COREAPP.DEV":
                    ScanditKey = Resources.GetString("Resources.scanditkey_dev.txt");
                    AppInsightsInstrumentationKey = Resources.GetString("Resources.appinsightskey_dev.txt");
                    APICompatRevision = 2;
                    break;

                case "COM.SYTANOR.COREAPP.TEST":
                    ScanditKey = Resources.GetString("Resources.scanditkey_test.txt");
                    AppInsightsInstrumentationKey = Resources.GetString("Resources.appinsightskey_test.txt");
                    APICompatRevision = 2;
                    break;

                case "COM.SYTANOR.COREAPP":
                    AppInsightsInstrumentationKey = Resources.GetString("Resources.appinsightskey_prod.txt");
                    // In the production build, the scanner key depends on the platform; any
                    // platform other than iOS and Android leaves it null.
                    switch (Device.RuntimePlatform ?? "")
                    {
                        case "iOS":
                            ScanditKey = Resources.GetString("Resources.scanditkey_production_ios.txt");
                            break;
                        case "Android":
                            ScanditKey = Resources.GetString("Resources.scanditkey_production_android.txt");
                            break;
                        default:
                            break;
                    }

                    APICompatRevision = 2;
                    break;
            }

            Version = BuildInfo.Version;
            // A build date left at DateTime.MinValue is replaced by the current time, so
            // VersionDateString then shows the launch date.
            if (BuildInfo.BuildDate == DateTime.MinValue)
            {
                BuildInfo.BuildDate = DateTime.Now;
            }

            InternalVersionDate = BuildInfo.BuildDate;

            // The database file goes in the local application data folder; constructing DB creates
            // the file and table if they are missing.
            DB = new DB(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SYTANORTrac.db3"));

            APIT = new APITChannel(BuildInfo.APIURL);
            
            // The constructor reads BuildInfo, so this must come after it is loaded.
            Diagnostics = new SYTANORAppDiagnostics();

            // Uses the same literal as DBKeys.SYTANORTracSettings.
            var tryLoadSettings = DB.GetValue<SYTANORTracSettings>("SPOTTracSettings");
            if (tryLoadSettings.Status == DBResultStatus.NotFound || tryLoadSettings.Status == DBResultStatus.Exception)
            {
                // Force it to write (bug fix required the first time we did this)
                AppSettings = new SYTANORTracSettings();

                // Invoice, HSL and bag symbology lists each get their own default list.
                AppSettings.InvoiceSymbologies = SYTANORTracSettings.GetDefaultSymbologySettings();
                AppSettings.HSLSymbologies = SYTANORTracSettings.GetDefaultSymbologySettings();
                AppSettings.BagSymbologies = SYTANORTracSettings.GetDefaultSymbologySettings();
                DB.SetValueAsync<SYTANORTracSettings>("SPOTTracSettings", AppSettings).GetAwaiter().GetResult();
            }
            else if (tryLoadSettings.Status == DBResultStatus.OK)
            {
                AppSettings = tryLoadSettings.Result;
            }

            // Fix for Symbology codes not being initialized at first run.
            //      It is required that we do this after the synchronous write above!
            if(AppSettings.InvoiceSymbologies[0].Code == 0)
            {
                // A code of 0 on the first invoice symbology is taken to mean the codes were never
                // set. Each default's code is copied into the three stored lists onto the entry
                // with the same Name, null names being compared as empty strings, and the result
                // is saved.
                var defaultSymts = SYTANORTracSettings.GetDefaultSymbologySettings();
                foreach (BarcodeSymbology sym in defaultSymts)
                {
                    AppSettings.InvoiceSymbologies.Find(s => (s.Name ?? "") == (sym.Name ?? "")).Code = sym.Code;
                    AppSettings.HSLSymbologies.Find(s => (s.Name ?? "") == (sym.Name ?? "")).Code = sym.Code;
                    AppSettings.BagSymbologies.Find(s => (s.Name ?? "") == (sym.Name ?? "")).Code = sym.Code;
                }
                await DB.SetValueAsync<SYTANORTracSettings>("SPOTTracSettings", AppSettings);
            }

            // Device ID lookup order: secure storage first, then the license backup handler, and
            // only if both are blank a new GUID in its hyphenated text form, which is written to
            // secure storage and to the backup. If secure storage has an ID but the backup is
            // blank, the ID is copied to the backup.
            var durableID = await SecureStorage.GetAsync(DeviceIdKey);
            if (string.IsNullOrEmpty(durableID))
            {
                // Check to see if we backed up the device id onto the backup license media...
                durableID = LicenseBackupHandler?.RetrieveDeviceId();
                if (string.IsNullOrWhiteSpace(durableID))
                {
                    // Save a new device ID
                    durableID = $"{Guid.NewGuid()}";

                    await SecureStorage.SetAsync(DeviceIdKey, durableID);

                    LicenseBackupHandler?.SaveDeviceId(durableID);
                }
            }
            else
            {
                if (string.IsNullOrWhiteSpace(LicenseBackupHandler?.RetrieveDeviceId()))
                {
                    LicenseBackupHandler?.SaveDeviceId(durableID);
                }
            }
            // From here DeviceKey returns this ID, and telemetry tags every event with it.
            CachedDeviceKey = durableID;

            // These three settings are forced on every start after the last save in this method,
            // so they hold in memory but are not written to the database here.
            AppSettings.HighDensityCameraMode = false;
            AppSettings.HoldToScan = false;
            AppSettings.LargeScanButtonEnabled = true;
        }

        /// <summary>
        /// Session state shared across the app; Diagnostics reads CurrentUserInfo and CurrentStore
        /// when it builds event properties.
        /// </summary>
        public static Guid? CurrentSPAccountNodeID;
        public static StoreInfo CurrentStore;
        public static StoreSettings CurrentStoreSettings;
        public static UserInfo CurrentUserInfo;
        public static UserSettings CurrentUserSettings;
        public static SYTANORTracSettings AppSettings;
        public static Guid? SessionAutoRenewSPAccountNodeID;
        /// <summary>
        /// Assigned in InitializeAsync and read by DeviceDetails and by the Diagnostics
        /// constructor.
        /// </summary>
        public static SPOT.AppFramework.BuildInfo BuildInfo;

        /// <summary>
        /// Sends page views and events to Application Insights, adding user, store and device
        /// properties to each.
        /// </summary>
        public class SYTANORAppDiagnostics
        {
            /// <summary>
            /// Set by the constructor: true for the dev and test builds, false for production and
            /// any other build.
            /// </summary>
            readonly bool CommitTelemetryImmediately;

            TelemetryClient? _tc;
            /// <summary>
            /// Creates the telemetry client on first use, with a double-checked lock so concurrent
            /// callers share one instance. The instrumentation key is read at that moment, so it
            /// has to be set before the first telemetry call.
            /// </summary>
            TelemetryClient TC
            {
                get
                {
                    if (_tc == null)
                    {
                        lock (LockObject)
                        {
                            if (_tc == null)
                            {
                                _tc = new TelemetryClient(TelemetryConfiguration.CreateFromConfiguration(
                                    $"<ApplicationInsights xmlns=\"http://schemas.microsoft.com/ApplicationInsights/2013/Settings\"><InstrumentationKey>{AppInsightsInstrumentationKey}</InstrumentationKey></ApplicationInsights>"
                                    ));
                            }
                        }
                    }
                    return _tc;
                }
            }
            readonly object LockObject = new object();

            /// <summary>
            /// Prefix for page view names: TrackPageView("Login") is sent as
            /// SYTANOR.SYTANORTrac.Login, while TrackEvent uses the name it is given.
            /// </summary>
            readonly string TelemetryRoot = "SYTANOR.SYTANORTrac";

            public SYTANORAppDiagnostics()
            {
                switch (BuildInfo.AppInstancePublishableLexicalKey.ToUpper() ?? "")
                {
                    case "COM.SYTANOR.COREAPP.DEV":
                        CommitTelemetryImmediately = true;
                        break;

                    case "COM.SYTANOR.COREAPP.TEST":
                        CommitTelemetryImmediately = true;
                        break;

                    case "COM.SYTANOR.COREAPP":
                        CommitTelemetryImmediately = false;
                        break;

                    default:
                        CommitTelemetryImmediately = false;
                        break;
                }
            }

            /// <summary>
            /// Without a current user, only UserName is added, with a not-yet-specified marker;
            /// without a store, both store keys get that marker. A store with a null NodeNumber
            /// reports an empty string.
            /// </summary>
            private Dictionary<string, string> GetStandardEventDictionary()
            {
                var ret = new Dictionary<string, string>();
                if (SYTANORApp.CurrentUserInfo != null)
                {
                    var usr = SYTANORApp.CurrentUserInfo;
                    ret.Add("UserName", usr.Username);
                    ret.Add("FirstName", usr.Firstname);
                    ret.Add("LastName", usr.Lastname);
                    ret.Add("UserID", $"{usr.UserID}");
                }
                else
                {
                    ret.Add("UserName", $"(Not Yet Specified)");
                }

                if (SYTANORApp.CurrentStore != null)
                {
                    var store = SYTANORApp.CurrentStore;
                    ret.Add("StoreName", store.Name);
                    ret.Add("StoreNumber", store.NodeNumber ?? "");
                }
                else
                {
                    ret.Add("StoreName", $"(Not Yet Specified)");
                    ret.Add("StoreNumber", $"(Not Yet Specified)");
                }

                ret.Add("DeviceKey", SYTANORApp.DeviceKey);

                var di = CrossDeviceInfo.Current;

                ret.Add("DeviceName", di.DeviceName);
                ret.Add("DeviceManufacturer", di.Manufacturer);
                ret.Add("DeviceModel", di.Model);
                ret.Add("DeviceVersion", di.Version);

                return ret;
            }
            /// <summary>
            /// Caller properties override standard ones with the same key and add new keys; for
            /// example, passing StoreName replaces the current store's name.
            /// </summary>
            public void TrackPageView(string name, Dictionary<string, string> additionalProperties = null)
            {
                PageViewTelemetry pvt = new PageViewTelemetry();
                pvt.Name = $"{TelemetryRoot}.{name}";
                pvt.Properties.Clear();
                var dict = GetStandardEventDictionary();
                if (additionalProperties != null)
                {
                    foreach (var prop in additionalProperties)
                    {
                        if (dict.ContainsKey(prop.Key))
                        {
                            dict[prop.Key] = prop.Value;
                        }
                        else
                        {
                            dict.Add(prop.Key, prop.Value);
                        }
                    }
                }
                foreach(var prop in dict)
                {
                    pvt.Properties.Add(prop.Key, prop.Value);
                }

                TC.TrackPageView(pvt);
            }

            public void TrackEvent(string name, Dictionary<string, string> additionalProperties = null)
            {
                var etDict = new Dictionary<string, string>();
                etDict = GetStandardEventDictionary();
                if(additionalProperties != null)
                {
                    foreach(var prop in additionalProperties)
                    {
                        if(etDict.ContainsKey(prop.Key))
                        {
                            etDict[prop.Key] = prop.Value;
                        }
                        else
                        {
                            etDict.Add(prop.Key, prop.Value);
                        }
                    }
                }

                try
                {
                    // A null APIT or CurrentLoginInfo raises an exception here, so the event is
                    // not sent and the catch records exception telemetry tagged TrackEvent plus
                    // the name instead.
                    if (!string.IsNullOrEmpty(SYTANORApp.APIT.CurrentLoginInfo.SessionID))
                    {
                        TC.Context.Session.Id = SYTANORApp.APIT.CurrentLoginInfo.SessionID;
                    }
                    else
                    {
                        TC.Context.Session.Id = null;
                    }


                    TC.TrackEvent(name, etDict);
                }
                catch (Exception ex)
                {
                    TC.TrackException(new Microsoft.ApplicationInsights.DataContracts.ExceptionTelemetry()
                    {
                        Exception = ex,
                        Message = $"TrackEvent-{name}"
                    });
                }
            }
        }
        #region Resources
        /// <summary>
        /// Resource names are the assembly's simple name, a dot, then key; in an assembly named
        /// App, GetString("Resources.buildinfo.json") reads App.Resources.buildinfo.json.
        /// </summary>
        public static class Resources
        {
            public static string GetString(string key)
            {
                Assembly assembly = typeof(SYTANORApp).Assembly;
                return assembly.ExtractResourceString($"{assembly.GetName(false).Name}.{key}");
            }
            public static byte[] GetBytes(string key)
            {
                Assembly assembly = typeof(SYTANORApp).Assembly;
                return assembly.ExtractResourceBytes($"{assembly.GetName(false).Name}.{key}");
            }
            public static System.IO.Stream GetStream(string key)
            {
                Assembly assembly = typeof(SYTANORApp).Assembly;
                // GetManifestResourceStream returns null when no resource has that name.
                return assembly.GetManifestResourceStream($"{assembly.GetName(false).Name}.{key}");
            }
        }
        #endregion

        #region ApplicationInsights and Telemetry
        /// <summary>
        /// Set in InitializeAsync per build and read lazily by the telemetry client.
        /// </summary>
        public static string AppInsightsInstrumentationKey;
        #endregion

        #region API COMPAT - DEBUG ONLY
        /// <summary>
        /// InitializeAsync sets this to 2 for each of the three recognized builds; any other build
        /// leaves it at 0.
        /// </summary>
        public static int APICompatRevision;
        public static bool APICompatRevisionRollingUpgradeChecked = false;
        #endregion
    }

    /// <summary>
    /// A popup button caption with an optional action; both are fixed at construction.
    /// </summary>
    public class PopupAction
    {
        public PopupAction(string caption, Action action = null)
        {
            Caption = caption;
            Action = action;
        }

        public string Caption { get; private set; }
        public Action Action { get; private set; }
    }

    public class SelectionItem
    {
        public string LexicalKey { get; set; }
        public string Text { get; set; }
        public string Description { get; set; }
        public string AutomationID { get; set; }
    }
}
