/*
 * Sets up the app's shared objects at start-up and applies locality settings received from the
 * server. InitializeAppAsync sets process-wide HTTP options and builds the AutoMapper
 * configuration on a background task. Meanwhile it creates the database, the SPOT and Clearent API
 * clients, the session and caching managers, and the ServicesContainer that hands them to each
 * service, then blocks until the mapper task ends. InitializeAPIClients fills client endpoints and
 * keys from settings, falling back to build info, and seeds default input masks.
 * InitializeEventLogger needs the clients to exist already. InitializeLocalitySettings rewrites
 * locality text, formats and masks from a server reply.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Reflection;
using System.Threading.Tasks;
using System.Diagnostics;
using System.Collections.Generic;
using System.ComponentModel;

using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using SPOT.Mobile.Client.Core.Managers;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.Clearent;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.Common;

namespace SPOT.Mobile.Client.Core
{
    /// <summary>
    /// Owns the single set of clients, managers and services for the app; other code reaches them
    /// through these fields and through Services.
    /// </summary>
    public class VELRENIAApp : AppFramework.App
    {
        /// <summary>
        /// Built last in InitializeAppAsync, so it stays null until that method has run.
        /// </summary>
        public ServicesContainer Services;
        
        public SPOTAPIClient SPOTAPIClient;
        public ClearentAPIClient ClearentAPIClient;
        /// <summary>
        /// Wraps the same DB and SPOTAPIClient held by this app, so services that take both see one
        /// shared client.
        /// </summary>
        public CachedSPOTAPIManager SPOTAPIManager;

        protected SPOTAPISessionManager SPOTAPISessionManager;
        protected DB DB;

        /// <summary>
        /// Builds a throwaway instance only to read BuildInfo; InitializeAppAsync is not run on it,
        /// so its clients, DB and Services stay null.
        /// </summary>
        public static BuildInfo GetAppBuildInfo()
        {
            var app = new VELRENIAApp();
            return app.BuildInfo;
        }

        public IEventLogger EventLogger { get; private set; }

        public override Type SettingsRootType => typeof(AppFramework.App);
        /// <summary>
        /// Stored here for other code to set and read; nothing in this class uses it.
        /// </summary>
        public object EventRecorder { get; set; }

        /// <summary>
        /// Despite the Task return type, the work runs synchronously on the caller's thread apart
        /// from the mapper task, and the method always reports success; failures surface as
        /// exceptions instead.
        /// </summary>
        public override Task<OperationResult<bool>> InitializeAppAsync()
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();

            // These ServicePointManager values are process-wide, so they affect every
            // HttpWebRequest made later, including the SPOT and Clearent clients.
            ServicePointManager.DnsRefreshTimeout = 0;
            ServicePointManager.DefaultConnectionLimit = 80;
            ServicePointManager.Expect100Continue = true;
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            var pendingTasks = new List<Task>();

            // Profile scanning and mapper setup run in parallel with the client wiring below; the
            // task is awaited near the end of this method.
            pendingTasks.Add(Task.Run(() =>
            {
                var profileType = typeof(AutoMapper.Profile);
                // Every subclass of AutoMapper.Profile in this assembly is instantiated through
                // its parameterless constructor, so a new profile with no such constructor makes
                // CreateInstance throw here.
                var profiles = typeof(VELRENIAApp).GetTypeInfo().Assembly.GetTypes()
                    .Where(t => profileType.IsAssignableFrom(t) && t != profileType)
                    .Select(t => Activator.CreateInstance(t))
                    .Cast<AutoMapper.Profile>()
                    .ToList();
                
                var mapperConfigExpression = new AutoMapper.Configuration.MapperConfigurationExpression();
                
                foreach (var profile in profiles)
                {
                    mapperConfigExpression.AddProfile(profile);
                }
                
                // AutoMapper 8.0.0 binds Enumerable's extension methods for every collection source, which .NET 7+ refuses (MaxFloat); no map uses them
                ((System.Collections.IList)typeof(AutoMapper.Profile).GetField("_sourceExtensionMethods", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(mapperConfigExpression)).Clear();
                // Installs the combined configuration into AutoMapper's static Mapper, so it is
                // shared by all code that maps in this process.
                AutoMapper.Mapper.Initialize(mapperConfigExpression);
                // Throws if any map leaves destination members unmapped; the exception is carried
                // by the task and rethrown at the WhenAll wait below.
                AutoMapper.Mapper.AssertConfigurationIsValid();
            }));
            
            // Created first because the session manager, the caching manager and several services
            // all take this DB.
            this.DB = DB.Instance(this.SQLiteDBConnectionProvider);

            this.SPOTAPIClient = new SPOTAPIClient(this.UserAgent, this.OSDescription);
            this.SPOTAPISessionManager = new SPOTAPISessionManager(this.DB, this.SPOTAPIClient);
            // The client and session manager refer to each other: the manager is built with the
            // client, then registered back as the client's session source.
            this.SPOTAPIClient.SetSessionProvider(this.SPOTAPISessionManager);
            this.SPOTAPIClient.SetRequestFactory(this.HTTPWebRequestFactory);

            this.ClearentAPIClient = new ClearentAPIClient(this.UserAgent);
            this.ClearentAPIClient.SetRequestFactory(this.HTTPWebRequestFactory);

            // Must come after DB and SPOTAPIClient are set, since it receives both.
            this.SPOTAPIManager = new CachedSPOTAPIManager(this.DB, this.SPOTAPIClient, base.Logger);

            // The container reads the app's fields in its constructor, so moving this line above
            // the client and manager setup would hand null to the services.
            this.Services = new ServicesContainer(this);

            // Runs while the mapper task may still be in progress.
            InitializeAPIClients();

            // GetResult rethrows the first failure from the mapper task directly rather than
            // wrapped in an AggregateException, so a bad profile fails start-up here.
            Task.WhenAll(pendingTasks).GetAwaiter().GetResult();

            sw.Stop();

            return Task.FromResult(new OperationResult<bool> { Status = ResultStatus.Success, Result = true });
        }

        /// <summary>
        /// Each client value prefers the settings value and falls back to BuildInfo only when the
        /// setting is null or empty.
        /// </summary>
        public void InitializeAPIClients()
        {
            var settings = (AppSettings)this.Settings;

            var apiURL = settings.System.APIURL.Value;
            if (string.IsNullOrEmpty(apiURL))
            {
                apiURL = this.BuildInfo.APIURL;
            }

            // The trailing slash decides what is appended: "api" becomes "api/q" and "api/" also
            // becomes "api/q". An empty URL is left empty and passed on as is.
            if (!string.IsNullOrEmpty(apiURL))
            {
                //add in q path, if it isn't already there
                apiURL += apiURL.EndsWith("/") ? "q" : "/q";
            }

            this.SPOTAPIClient.QRequestAPIURL = apiURL;

            var accountKey = settings.System.APIAccountKey.Value;
            if (string.IsNullOrEmpty(accountKey))
            {
                accountKey = this.BuildInfo.APIKey;
            }

            this.SPOTAPIClient.AccountKey = accountKey;

            var securityID = settings.System.APISecurityID.Value;
            if (string.IsNullOrEmpty(securityID))
            {
                // BuildInfo.SecurityID is not a string, so it is converted with ToString before
                // being stored on the client.
                securityID = this.BuildInfo.SecurityID.ToString();
            }

            this.SPOTAPIClient.SecurityID = securityID;

            // The three Clearent values are copied straight from the credit-card settings with no
            // build-info fallback, so an empty setting reaches the client unchanged.
            var clearentAPIRootURL = settings.System.CreditCard.ClearentAPIRootURL.Value;
            ClearentAPIClient.APIRootURL = clearentAPIRootURL;

            var clearentAPISecretKey = settings.System.CreditCard.ClearentAPISecretKey.Value;
            ClearentAPIClient.APISecretKey = clearentAPISecretKey;

            var clearentAPIPublicKey = settings.System.CreditCard.ClearentAPIPublicKey.Value;
            ClearentAPIClient.APIPublicKey = clearentAPIPublicKey;
            
            //Set up default masks if empty 
            if (settings.System.Locality.PostalCodeMasks.Items.Count() == 0)
            {
                // Mask entries are keyed "X1", "X2" and so on; the default is stored at device
                // level under this installation's InstanceID.
                var postalCodeMask = settings.System.Locality.PostalCodeMasks.GetOrCreate("X1");
                settings.System.Locality.PostalCodeMasks.InitializeInstance(postalCodeMask);
                postalCodeMask.Mask.SetValue(ValueLevel.Device, this.Context.AppInstance.InstanceID.ToString(), "#####");
            }

            //Set up default masks if empty 
            if (settings.System.Locality.PhoneMasks.Items.Count() == 0)
            {
                var phoneMask = settings.System.Locality.PhoneMasks.GetOrCreate("X1");
                settings.System.Locality.PhoneMasks.InitializeInstance(phoneMask);
                phoneMask.Mask.SetValue(ValueLevel.Device, this.Context.AppInstance.InstanceID.ToString(), "###-###-####");
            }

            // Written at application level on every call, so any earlier application-level value
            // is overwritten each time this method runs.
            settings.Views.Signup.ConfirmPasswordRequired.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), false);

            //We will hide the route field on app launch by default.
            settings.Views.Signup.HideRouteServiceField.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), true);

        }

        /// <summary>
        /// Only the first logger is kept; later calls return without effect. SPOTAPIClient and
        /// ClearentAPIClient must already exist, which means InitializeAppAsync must have run.
        /// </summary>
        public void InitializeEventLogger(IEventLogger eventLogger)
        {
            if (EventLogger != null) return;
            
            EventLogger = eventLogger;
            this.SPOTAPIClient.SetEventLogger(eventLogger);
            this.ClearentAPIClient.SetEventLogger(eventLogger);
        }


        /// <summary>
        /// A null reply changes nothing. Otherwise each non-empty string overwrites its
        /// application-level setting, and an empty one leaves the previous value in place.
        /// </summary>
        public void InitializeLocalitySettings(LocalitySettingsReturnObject localitySettings)
        {
            if (localitySettings == null) return;
            
            var settings = (AppSettings)this.Settings;

            var localityNameLong = localitySettings.LocalityNameLong;
            if (!string.IsNullOrEmpty(localityNameLong))
            {
                settings.System.Locality.LocalityNameLong.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), localityNameLong);
            }

            var localityNameShort = localitySettings.LocalityNameShort;
            if (!string.IsNullOrEmpty(localityNameShort))
            {
                settings.System.Locality.LocalityNameShort.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), localityNameShort);
            }

            var language = localitySettings.Language;
            if (!string.IsNullOrEmpty(language))
            {
                settings.System.Locality.Language.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), language);
            }

            var level2Name = localitySettings.Level2Name;
            if (!string.IsNullOrEmpty(level2Name))
            {
                settings.System.Locality.Level2Name.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), level2Name);
                // The same Level2Name text also becomes the state/province input hint.
                settings.Views.General.InputFields.StateProvinceInputFieldHint.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), level2Name);
            }

            var postalCodeName = localitySettings.PostalCodeName;
            // When the reply has no postal code name, "Postal Code" is used unless the short
            // locality name setting equals "USA"; that setting may already have been replaced a
            // few lines above.
            if (string.IsNullOrEmpty(postalCodeName) && settings.System.Locality.LocalityNameShort != "USA")
            {
                postalCodeName = "Postal Code";
            }
            if (!string.IsNullOrEmpty(postalCodeName))
            {
                settings.System.Locality.PostalCodeName.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), postalCodeName);
                // One name drives four strings; for example, "ZIP" yields the error "ZIP is
                // required" and the hint "ZIP" on both postal code fields.
                settings.Views.General.ValidationErrors.ZipRequiredError.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), postalCodeName + " is required");
                settings.Views.General.InputFields.PostalCodeInputFieldHint.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), postalCodeName);
                settings.Views.General.InputFields.BillingPostalCodeInputFieldHint.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), postalCodeName);
            }

            var shortDateFormat = localitySettings.ShortDateFormat;
            if (!string.IsNullOrEmpty(shortDateFormat))
            {
                // The reply's format strings are converted by FormatHelper before being stored, so
                // the setting holds the converted value rather than the raw text.
                settings.System.Locality.DateFormat.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), FormatHelper.StringToDateFormat(shortDateFormat));
            }

            var timeFormat = localitySettings.TimeFormat;
            if (!string.IsNullOrEmpty(timeFormat))
            {
                settings.System.Locality.TimeFormat.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), FormatHelper.StringToTimeFormat(timeFormat));
            }

            var weekdayFormat = localitySettings.WeekdayFormat;
            if (!string.IsNullOrEmpty(weekdayFormat))
            {
                settings.System.Locality.WeekdayFormat.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), weekdayFormat);
            }

            var currencyNameSingular = localitySettings.CurrencyNameSingular;
            if (!string.IsNullOrEmpty(currencyNameSingular))
            {
                settings.System.Locality.CurrencyNameSingular.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), currencyNameSingular);
            }

            var currencyNamePlural = localitySettings.CurrencyNamePlural;
            if (!string.IsNullOrEmpty(currencyNamePlural))
            {
                settings.System.Locality.CurrencyNamePlural.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), currencyNamePlural);
            }

            var currencySymbol = localitySettings.CurrencySymbol;
            if (!string.IsNullOrEmpty(currencySymbol))
            {
                settings.System.Locality.CurrencySymbol.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), currencySymbol);
            }

            var digitsAfterDecimal = localitySettings.DigitsAfterDecimal;

            if (!string.IsNullOrEmpty(digitsAfterDecimal))
            {
                // A value that does not parse as an integer is ignored, leaving the stored digit
                // count unchanged.
                if (Int32.TryParse(digitsAfterDecimal, out int digits))
                {
                    settings.System.Locality.DigitsAfterDecimal.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), digits);
                }
            }

            // Assigned unconditionally to a static on AddressModel, so a null or empty sequence
            // from the reply replaces the current one for all address models.
            UI.Address.Models.AddressModel.CityLineSequence = localitySettings.CityLineSequence;

            var digitGroupingSymbol = localitySettings.DigitGroupingSymbol;
            if (!string.IsNullOrEmpty(digitGroupingSymbol))
            {
                settings.System.Locality.DigitGroupingSymbol.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), digitGroupingSymbol);
            }

            // ToList takes a snapshot of the keys first, so Remove does not alter the collection
            // being enumerated; every existing phone and postal code mask is cleared before new
            // ones are added.
            foreach (var maskToRemove in settings.System.Locality.PhoneMasks.Keys.ToList())
            {
                settings.System.Locality.PhoneMasks.Remove(maskToRemove);
            }

            foreach (var maskToRemove in settings.System.Locality.PostalCodeMasks.Keys.ToList())
            {
                settings.System.Locality.PostalCodeMasks.Remove(maskToRemove);
            }

            // With validations disabled, each kind gets a single "*" mask and the server's masks
            // are not applied.
            if (settings.System.Locality.DisableAllValidations == true)
            {
                var phoneMask = settings.System.Locality.PhoneMasks.GetOrCreate("X1");
                settings.System.Locality.PhoneMasks.InitializeInstance(phoneMask);
                phoneMask.Mask.SetValue(ValueLevel.Device, this.Settings.Context.AppInstance.InstanceID.ToString(), "*");

                var postalCodeMask = settings.System.Locality.PostalCodeMasks.GetOrCreate("X1");
                settings.System.Locality.PostalCodeMasks.InitializeInstance(postalCodeMask);
                postalCodeMask.Mask.SetValue(ValueLevel.Device, this.Settings.Context.AppInstance.InstanceID.ToString(), "*");
            }
            else
            {
                // A missing mask list is treated as empty, which leads to the default masks
                // further down.
                var phoneMasks = (localitySettings.PhoneMask?.ToArray() ?? new string[0]);
                var postalCodeMasks = (localitySettings.PostalCodeMask?.ToArray() ?? new string[0]);

                int i = 0;
                foreach (var phoneMask in phoneMasks)
                {
                    if (!string.IsNullOrEmpty(phoneMask))
                    {
                        // The counter advances only for non-empty masks, so keys stay consecutive:
                        // the list "", "###" produces just X1 = "###".
                        var mask = settings.System.Locality.PhoneMasks.GetOrCreate(string.Format("X{0}", ++i));
                        settings.System.Locality.PhoneMasks.InitializeInstance(mask);
                        mask.Mask.SetValue(ValueLevel.Device, this.Settings.Context.AppInstance.InstanceID.ToString(), phoneMask);
                    }
                }

                int j = 0;

                foreach (var postalCodeMask in postalCodeMasks)
                {
                    if (!string.IsNullOrEmpty(postalCodeMask))
                    {
                        var mask = settings.System.Locality.PostalCodeMasks.GetOrCreate(string.Format("X{0}", ++j));
                        settings.System.Locality.PostalCodeMasks.InitializeInstance(mask);
                        mask.Mask.SetValue(ValueLevel.Device, this.Settings.Context.AppInstance.InstanceID.ToString(), postalCodeMask);
                    }
                }

                // If the reply gave no usable phone masks, the same default used by
                // InitializeAPIClients is restored.
                if (settings.System.Locality.PhoneMasks.Items.Count() == 0)
                {
                    var phoneMask = settings.System.Locality.PhoneMasks.GetOrCreate("X1");
                    settings.System.Locality.PhoneMasks.InitializeInstance(phoneMask);
                    phoneMask.Mask.SetValue(ValueLevel.Device, this.Settings.Context.AppInstance.InstanceID.ToString(), "###-###-####");
                }

                if (settings.System.Locality.PostalCodeMasks.Items.Count() == 0)
                {
                    var postalCodeMask = settings.System.Locality.PostalCodeMasks.GetOrCreate("X1");
                    settings.System.Locality.PostalCodeMasks.InitializeInstance(postalCodeMask);
                    postalCodeMask.Mask.SetValue(ValueLevel.Device, this.Context.AppInstance.InstanceID.ToString(), "#####");
                }
            }

            // Both current texts are read before either is written. Writing first would make
            // StateRequiredError pick up the suburb text instead of the old city text.
            if (settings.System.Locality.LocalityNameShort == "NZ")
            {
                var cityRequired = settings.Views.General.ValidationErrors.SuburbRequiredError.Value;
                var stateRequired = settings.Views.General.ValidationErrors.CityRequiredError.Value;

                settings.Views.General.ValidationErrors.CityRequiredError.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), cityRequired);
                settings.Views.General.ValidationErrors.StateRequiredError.SetValue(ValueLevel.Application, this.Context.AppInstance.AppID.ToString(), stateRequired);
            }
        }
        
        /// <summary>
        /// Hidden from IntelliSense, but still public; callers reach it through
        /// VELRENIAApp.Services.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public class ServicesContainer
        {
            VELRENIAApp app;

            AddressService addressService;
            CouponService couponService;
            CustomerService customerService;
            FranchiseService franchiseService;
            LocalityService localityService;
            LocationService locationService;
            MetaStoreService metaStoreService;
            CreditCardService creditCardService;
            OrderService orderService;
            LockerService lockerService;
            StorageService storageService;

            public AddressService Address => this.addressService;
            public CouponService Coupon => this.couponService;
            public CustomerService Customer => this.customerService;
            public FranchiseService Franchise => this.franchiseService;
            public LocalityService Locality => this.localityService;
            public LocationService Location => this.locationService;
            public MetaStoreService MetaStore => this.metaStoreService;
            public CreditCardService CreditCard => this.creditCardService;
            public OrderService Order => this.orderService;
            public LockerService Locker => this.lockerService;
            public StorageService Storage => this.storageService;

            /// <summary>
            /// Each service is created once here and reused for the container's lifetime. The DB,
            /// the SPOT clients and the caching manager are shared by reference among the services
            /// that take them. CreditCardService is the only one given the Clearent client.
            /// </summary>
            public ServicesContainer(VELRENIAApp app)
            {
                this.app = app;
                this.addressService = new AddressService(app.SPOTAPIClient, app, app.Logger);
                this.couponService = new CouponService(app.SPOTAPIManager, app.SPOTAPIClient, app.Logger);
                this.customerService = new CustomerService(app.SPOTAPIManager, app.SPOTAPIClient, app.DB, app);
                this.franchiseService = new FranchiseService(app.SPOTAPIManager, app.SPOTAPIClient, app.DB);
                this.localityService = new LocalityService(app.SPOTAPIManager, app.SPOTAPIClient, app.Logger);
                this.locationService = new LocationService(app.DB, app.Logger);
                this.metaStoreService = new MetaStoreService(app.DB, app.Logger);
                this.creditCardService = new CreditCardService(app.ClearentAPIClient, app.Logger);
                this.orderService = new OrderService(app.SPOTAPIManager, app.SPOTAPIClient, app.Logger);
                this.lockerService = new LockerService(app.SPOTAPIManager, app.SPOTAPIClient, app.Logger);
                this.storageService = new StorageService(app.DB, app.Logger);
            }
        }
    }
}
