using Xamarin.Forms;

namespace SPOT.App.Controls
{
    /// <summary>
    /// A frame with a shadow of the given elevation; the platform renderer applies it.
    /// </summary>
    public class DropShadowFrame : Frame
    {
        public static readonly BindableProperty ElevationProperty =
            BindableProperty.Create(nameof(Elevation), typeof(float), typeof(DropShadowFrame), 4.0f);

        public float Elevation
        {
            get { return (float)GetValue(ElevationProperty); }
            set { SetValue(ElevationProperty, value); }
        }
    }
}
