// Stand-in for the AndroidX Core and AppCompat libraries (Xamarin.AndroidX.Core, Xamarin.AndroidX.AppCompat).
using Android.Content;

namespace AndroidX.Core.View
{
    public static class ViewCompat
    {
        public static void SetElevation(global::Android.Views.View view, float elevation) => view.Elevation = elevation;
    }
}

namespace AndroidX.Core.Content
{
    // 003 names this namespace in a using line and calls nothing in it.
    public static class ContextCompat
    {
    }
}

namespace AndroidX.AppCompat.App
{
    public class AppCompatActivity : global::Android.App.Activity
    {
    }
}

namespace AndroidX.AppCompat.Widget
{
    public class AppCompatButton : global::Android.Widget.Button
    {
        public AppCompatButton(Context context) : base(context)
        {
        }
    }
}
