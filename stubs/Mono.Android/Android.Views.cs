// Stand-in for Mono.Android's Android.Views and Android.Widget types: views that keep their state and raise their events; no drawing.
using System;
using Android.Animation;
using Android.Content;
using Android.Content.Res;
using Android.Graphics.Drawables;

namespace Android.Views
{
    public class View : Java.Lang.Object
    {
        public View(Context context)
        {
            Context = context;
        }

        public Context Context { get; }
        public Resources Resources => Context.Resources;
        public float Elevation { get; set; }
        public StateListAnimator StateListAnimator { get; set; }
        public int PaddingLeft { get; private set; }
        public int PaddingTop { get; private set; }
        public int PaddingRight { get; private set; }
        public int PaddingBottom { get; private set; }

        public event EventHandler<TouchEventArgs> Touch;

        public void SetPadding(int left, int top, int right, int bottom)
        {
            PaddingLeft = left;
            PaddingTop = top;
            PaddingRight = right;
            PaddingBottom = bottom;
        }

        // Hands a touch to the view's Touch handlers; true when one handled it.
        public virtual bool DispatchTouchEvent(MotionEvent e)
        {
            if (Touch == null)
            {
                return false;
            }
            var args = new TouchEventArgs(true, e);
            Touch(this, args);
            return args.Handled;
        }

        public class TouchEventArgs : EventArgs
        {
            public TouchEventArgs(bool handled, MotionEvent e)
            {
                Handled = handled;
                Event = e;
            }

            public bool Handled { get; set; }
            public MotionEvent Event { get; }
        }
    }

    public class ViewGroup : View
    {
        public ViewGroup(Context context) : base(context)
        {
        }
    }

    public class MotionEvent : Java.Lang.Object
    {
        MotionEvent(MotionEventActions action)
        {
            Action = action;
        }

        public MotionEventActions Action { get; }

        public static MotionEvent Obtain(long downTime, long eventTime, MotionEventActions action, float x, float y, MetaKeyStates metaState)
            => new MotionEvent(action);
    }

    public enum MotionEventActions
    {
        Down = 0,
        Up = 1,
        Move = 2,
        Cancel = 3,
        ButtonRelease = 12
    }

    [Flags]
    public enum MetaKeyStates
    {
        None = 0
    }

    [Flags]
    public enum GravityFlags
    {
        NoGravity = 0
    }
}

namespace Android.Widget
{
    public class TextView : Android.Views.View
    {
        readonly Drawable[] compoundDrawables = new Drawable[4];

        public TextView(Context context) : base(context)
        {
        }

        public string Text { get; set; }
        public bool IsAllCaps { get; private set; }

        public void SetAllCaps(bool allCaps) => IsAllCaps = allCaps;

        public void SetCompoundDrawables(Drawable left, Drawable top, Drawable right, Drawable bottom)
        {
            compoundDrawables[0] = left;
            compoundDrawables[1] = top;
            compoundDrawables[2] = right;
            compoundDrawables[3] = bottom;
        }

        public Drawable[] GetCompoundDrawables() => (Drawable[])compoundDrawables.Clone();
    }

    public class Button : TextView
    {
        public Button(Context context) : base(context)
        {
        }
    }
}
