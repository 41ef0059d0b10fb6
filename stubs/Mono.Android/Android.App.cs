// Stand-in for Mono.Android's Android.App and Android.OS types: an activity that a host creates and drives through its lifecycle.
using Android.Content;
using Android.OS;

namespace Android.App
{
    public class Application : Context
    {
        // The process's application object.
        public static Context Context { get; } = new Application();
    }

    public class Activity : Context
    {
        protected virtual void OnCreate(Bundle savedInstanceState)
        {
        }

        protected virtual void OnStart()
        {
        }

        protected virtual void OnResume()
        {
        }

        protected virtual void OnPause()
        {
        }

        protected virtual void OnStop()
        {
        }

        protected virtual void OnDestroy()
        {
        }

        // The host's side: what the system does to drive an activity.
        public void PerformCreate(Bundle savedInstanceState) => OnCreate(savedInstanceState);
        public void PerformStart() => OnStart();
        public void PerformResume() => OnResume();
        public void PerformPause() => OnPause();
        public void PerformStop() => OnStop();
        public void PerformDestroy() => OnDestroy();
    }
}

namespace Android.OS
{
    public class Bundle : Java.Lang.Object
    {
    }

    public enum BuildVersionCodes
    {
        R = 30
    }

    public static class Build
    {
        public static class VERSION
        {
            // The stand-in device runs Android 11.
            public static BuildVersionCodes SdkInt => BuildVersionCodes.R;
        }
    }

    public static class Environment
    {
        public const string DirectoryDocuments = "Documents";

        // The device's shared storage is a folder under this machine's temporary directory.
        public static Java.IO.File ExternalStorageDirectory { get; } =
            new Java.IO.File(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "android-stand-in", "storage"));
    }
}
