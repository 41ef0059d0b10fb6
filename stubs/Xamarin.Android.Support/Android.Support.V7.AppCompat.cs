// Stand-in for the Android Support Library v7 AppCompat (Xamarin.Android.Support.v7.AppCompat) in its old
// Android.Support.V7.* namespaces: the AppCompat activity with its toolbar as the action bar, the toolbar, the
// compat switch and linear layout. No drawing.
using Android.Content;
using Android.Util;
using Android.Views;
using Android.Widget;

namespace Android.Support.V7.App
{
    using Toolbar = Android.Support.V7.Widget.Toolbar;

    public class AppCompatActivity : Android.Support.V4.App.FragmentActivity
    {
        // The toolbar that stands as the action bar, once the activity has set one.
        public ActionBar SupportActionBar { get; private set; }

        public void SetSupportActionBar(Toolbar toolbar) => SupportActionBar = toolbar == null ? null : new ActionBar();
    }

    public class ActionBar : Java.Lang.Object
    {
        const int DisplayShowHome = 2;
        const int DisplayHomeAsUp = 4;
        const int DisplayShowTitle = 8;
        const int DisplayShowCustom = 16;

        internal ActionBar()
        {
        }

        // What the bar shows: home, up arrow, title, custom view (ActionBar.DISPLAY_* flags).
        public int DisplayOptions { get; set; } = DisplayShowHome | DisplayShowTitle;

        // The home button always reaches OnOptionsItemSelected on the stand-in (the screen's "up").
        public void SetHomeButtonEnabled(bool enabled)
        {
        }

        public void SetDisplayHomeAsUpEnabled(bool showHomeAsUp) => SetDisplay(DisplayHomeAsUp, showHomeAsUp);
        public void SetDisplayShowTitleEnabled(bool showTitle) => SetDisplay(DisplayShowTitle, showTitle);
        public void SetDisplayShowCustomEnabled(bool showCustom) => SetDisplay(DisplayShowCustom, showCustom);

        void SetDisplay(int option, bool on) => DisplayOptions = on ? DisplayOptions | option : DisplayOptions & ~option;
    }
}

namespace Android.Support.V7.Widget
{
    public class Toolbar : ViewGroup
    {
        public Toolbar(Context context) : base(context)
        {
        }

        public Toolbar(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }
    }

    public class SwitchCompat : CompoundButton
    {
        public SwitchCompat(Context context) : base(context)
        {
        }

        public SwitchCompat(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }
    }

    public class LinearLayoutCompat : ViewGroup
    {
        public LinearLayoutCompat(Context context) : base(context)
        {
        }

        public LinearLayoutCompat(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public new class LayoutParams : MarginLayoutParams
        {
            public LayoutParams(int width, int height) : base(width, height)
            {
            }

            public LayoutParams(ViewGroup.LayoutParams source) : base(source)
            {
            }
        }
    }
}

// 007 names this namespace in a using line and calls nothing in it.
namespace Android.Support.V7.View.Menu
{
    internal static class NamedOnly
    {
    }
}
