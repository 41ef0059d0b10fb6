using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// The app's log: the device log.
    /// </summary>
    public class Log : ILog
    {
        private const string Tag = "VELRENIA";

        public void Info(string message)
        {
            global::Android.Util.Log.Info(Tag, message);
        }

        public void Error(string message)
        {
            global::Android.Util.Log.Error(Tag, message);
        }
    }
}
