// Stand-in for Telerik's Android button renderer: renders a Telerik button as a native button, like the Forms button renderer.
using Android.Content;

namespace Telerik.XamarinForms.InputRenderer.Android
{
    public class ButtonRenderer : Xamarin.Forms.Platform.Android.AppCompat.ButtonRenderer
    {
        public ButtonRenderer(Context context) : base(context)
        {
        }
    }
}
