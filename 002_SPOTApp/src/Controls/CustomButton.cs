using Xamarin.Forms;

namespace SPOT.App.Controls
{
    /// <summary>
    /// A button whose image is tinted (TintColor) and whose text may keep its case (TextAllCaps); the platform renderer applies both.
    /// </summary>
    public class CustomButton : Button
    {
        public static readonly BindableProperty TintColorProperty =
            BindableProperty.Create(nameof(TintColor), typeof(Color), typeof(CustomButton), Color.Default);

        public Color TintColor
        {
            get { return (Color)GetValue(TintColorProperty); }
            set { SetValue(TintColorProperty, value); }
        }

        public bool TextAllCaps { get; set; }
    }
}
