using System;
using Android.Content;
using Android.Util;
using Android.Views;
using Android.Widget;

namespace SPOT.Mobile.Client.Android.UI.Widget.ListMap
{
    /// <summary>
    /// A frame around a map inside a scrolling list: tells when a finger goes down on it and when it lifts,
    /// so that the list can leave the map's gestures to the map.
    /// </summary>
    public class TouchableWrapper : FrameLayout
    {
        public TouchableWrapper(Context context) : base(context)
        {
        }

        public TouchableWrapper(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public event Action TouchDown;
        public event Action TouchUp;

        public override bool DispatchTouchEvent(MotionEvent e)
        {
            switch (e.Action)
            {
                case MotionEventActions.Down:
                    TouchDown?.Invoke();
                    break;
                case MotionEventActions.Up:
                case MotionEventActions.Cancel:
                    TouchUp?.Invoke();
                    break;
            }
            return base.DispatchTouchEvent(e);
        }
    }
}
