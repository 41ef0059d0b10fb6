using Android.Graphics;

namespace SPOT.Mobile.Client.Android.UI.Widget.TypefaceSpan
{
    /// <summary>
    /// A span that draws its part of a text in a font of the app's assets.
    /// </summary>
    public class TypefaceSpanCustomFont : global::Android.Text.Style.TypefaceSpan
    {
        public TypefaceSpanCustomFont(string family, Typeface typeface) : base(family)
        {
            Typeface = typeface;
        }

        public Typeface Typeface { get; }
    }
}
