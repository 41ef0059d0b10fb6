// Stand-in for Mono.Android's Android.Preferences: the namespace, which the app imports and uses nothing of.
namespace Android.Preferences
{
    public static class PreferenceManager
    {
    }
}
