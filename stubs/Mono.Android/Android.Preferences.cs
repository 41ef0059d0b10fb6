// Stand-in for Mono.Android's Android.Preferences: the app's default shared preferences.
using Android.Content;

namespace Android.Preferences
{
    public static class PreferenceManager
    {
        // The preferences file Android names after the package.
        public static ISharedPreferences GetDefaultSharedPreferences(Context context) =>
            context.GetSharedPreferences(context.PackageName + "_preferences", FileCreationMode.Private);
    }
}
