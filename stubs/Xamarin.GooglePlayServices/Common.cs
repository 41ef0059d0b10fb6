// Stand-in for Google Play services' base as Xamarin binds it (Xamarin.GooglePlayServices.Base and .Basement:
// Android.Gms.Common, Android.Gms.Common.Apis). The stand-in device has Play services: these stand-ins are them.
using Android.App;
using Android.OS;
using Android.Runtime;

namespace Android.Gms.Common
{
    public class ConnectionResult : Java.Lang.Object
    {
        public const int Success = 0;
        public const int ServiceMissing = 1;
        public const int ServiceVersionUpdateRequired = 2;
        public const int ServiceDisabled = 3;
        public const int ServiceInvalid = 9;

        public ConnectionResult(int errorCode)
        {
            ErrorCode = errorCode;
        }

        public int ErrorCode { get; }
    }

    public class GoogleApiAvailability : Java.Lang.Object
    {
        GoogleApiAvailability()
        {
        }

        public static GoogleApiAvailability Instance { get; } = new GoogleApiAvailability();

        public int IsGooglePlayServicesAvailable(global::Android.Content.Context context) => ConnectionResult.Success;

        // The errors that the person can mend by installing, updating or enabling Play services.
        public bool IsUserResolvableError(int errorCode) => errorCode == ConnectionResult.ServiceMissing
            || errorCode == ConnectionResult.ServiceVersionUpdateRequired || errorCode == ConnectionResult.ServiceDisabled
            || errorCode == ConnectionResult.ServiceInvalid;

        public Dialog GetErrorDialog(Activity activity, int errorCode, int requestCode) => IsUserResolvableError(errorCode)
            ? new AlertDialog.Builder(activity).SetTitle("Google Play services").SetMessage("This app needs Google Play services, which are not available on your phone (error " + errorCode + ").").Create()
            : null;
    }
}

namespace Android.Gms.Common.Apis
{
    public abstract class GoogleApiClient : Java.Lang.Object
    {
        public interface IConnectionCallbacks : IJavaObject
        {
            void OnConnected(Bundle connectionHint);
            void OnConnectionSuspended(int cause);
        }

        public interface IOnConnectionFailedListener : IJavaObject
        {
            void OnConnectionFailed(ConnectionResult result);
        }
    }
}
