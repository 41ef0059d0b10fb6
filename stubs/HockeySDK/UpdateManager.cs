// Stand-in for HockeyApp.Android.UpdateManager (HockeySDK.Xamarin's Android binding): the in-app update check.
namespace HockeyApp.Android
{
    public static class UpdateManager
    {
        // Stops the update check that Register started; the app registers none, so there is nothing to stop.
        public static void Unregister()
        {
        }
    }
}
