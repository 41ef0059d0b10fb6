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
    public static class ContextCompat
    {
        public static global::Android.Content.PM.Permission CheckSelfPermission(Context context, string permission) => context.CheckSelfPermission(permission);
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
