using Android.Content.Res;
using Android.Graphics;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.Widget
{
    /// <summary>
    /// The app's fonts, read from the "fonts" folder of its assets.
    /// </summary>
    public static class TypefaceStyleHelper
    {
        private const string BoldFontName = "OpenSans-Bold";

        public static Typeface GetTypefaceBold(AssetManager assetManager)
        {
            return GetTypeface(assetManager, BoldFontName);
        }

        public static Typeface GetTypeface(AssetManager assetManager, string fontName)
        {
            return Typeface.CreateFromAsset(assetManager, "fonts/" + ResourceHelpers.AdjustFontName(fontName));
        }
    }
}
