/*
 * Gives the shared app framework Android versions of logging, alerts, HTTP request creation,
 * SQLite connections and locale lookup through one IAppPlatformHandler object. The constructor
 * reads the system display density once and picks the image scaling size that later calls return.
 * The service getters hand back the field instances made with the handler, so callers share one
 * logger, alerter, request factory and SQLite provider. Country and language are read from the
 * base activity's static lookups on each call.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.AppFramework;
using System.Threading.Tasks;
using SPOT.AppFramework;
using Android.Content.Res;

namespace SPOT.Mobile.Client.Android
{
    /// <summary>
    /// Keeps every member, even those reached only through the interface, from being stripped by
    /// the linker.
    /// </summary>
    [global::Android.Runtime.Preserve(AllMembers = true)]
    class AppPlatformHandler : IAppPlatformHandler
    {
        //A way to write on the log.
        Code.Log Log = new Code.Log();

        //A way to alert the user.
        Code.UIAlertWindow AlertPresenter = new Code.UIAlertWindow();

        Code.HttpWebRequestFactory HttpWebRequestFactory = new Code.HttpWebRequestFactory();
        private ImageScalingFactor scaling = ImageScalingFactor.MED;
        private Code.SQLite_Android SQLite = new Code.SQLite_Android();
        
        public AppPlatformHandler()
        {
            // Each density falls in exactly one band: 1.0 gives SMALL, 1.5 gives MED, 3.0 gives
            // LARGE, so the MED default is always replaced.
            var density = Resources.System.DisplayMetrics.Density;
            if (density <= 1.0f)
            {
                scaling = ImageScalingFactor.SMALL;
            }
            else if (density <= 2.0)
            {
                scaling = ImageScalingFactor.MED;
            }
            else
            {
                scaling = ImageScalingFactor.LARGE;
            }
        }

        public IUIAlertWindow GetAlerter()
        {
            return AlertPresenter;
        }

        public IHttpWebRequestFactory GetHTTPWebRequestFactory()
        {
            return HttpWebRequestFactory;
        }

        public ImageScalingFactor GetImageScalingFactor()
        {
            return scaling;
        }

        public ILog GetLogger()
        {
            return Log;
        }

        public string GetCountryCode()
        {
            //return the currently configured country.
            return UI.BaseAppCompatActivity.GetCountryCode();
        }

        public string GetLanguageCode()
        {
            //return the currently configured language.
            return UI.BaseAppCompatActivity.GetLanguageCode();
        }

        public string GetOSDescription()
        {
            return "Android";
        }

        public ISQLiteConnectionProvider GetSQLiteDBConnectionProvider()
        {
            return SQLite;
        }

        public string GetUserAgent()
        {
            return "Android VELRENIA 3.0";
        }

        /// <summary>
        /// Returns an already completed successful result, so awaiting it never waits.
        /// </summary>
        public Task<OperationResult<bool>> InitializeAppOnPlatformAsync()
        {
            //Initialization done on app startup, don't need any platform-specific initialization.

            return Task.FromResult(new OperationResult<bool>()
            {
                Result = true,
                Status = SPOT.AppFramework.ResultStatus.Success
            });
        }
    }
}
