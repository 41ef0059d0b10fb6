using Android.Content;
using Android.Util;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// The app's button: a clickable TextViewBase, so the framework's button attributes apply to it.
    /// </summary>
    public class Button : TextViewBase
    {
        public Button(Context context) : base(context)
        {
            Clickable = true;
        }

        public Button(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Clickable = true;
        }
    }
}
