// Stand-in for Mono.Android's Android.Runtime and Android (Manifest) types.
namespace Android.Runtime
{
    public static class ResourceIdManager
    {
        // Resource ids are compiled in as constants on the stand-in: nothing to update.
        public static void UpdateIdValues()
        {
        }
    }
}

namespace Android
{
    public static class Manifest
    {
        public static class Permission
        {
            public const string Camera = "android.permission.CAMERA";
            public const string ReadExternalStorage = "android.permission.READ_EXTERNAL_STORAGE";
            public const string WriteExternalStorage = "android.permission.WRITE_EXTERNAL_STORAGE";
        }
    }
}
