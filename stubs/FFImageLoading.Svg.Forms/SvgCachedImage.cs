// Stand-in for FFImageLoading.Svg.Forms.SvgCachedImage and SvgImageSource (Xamarin.FFImageLoading.Svg.Forms, not served here):
// a Forms Image whose Source also takes "resource://" names.
using System.Reflection;
using Xamarin.Forms;

namespace FFImageLoading.Svg.Forms
{
    public class SvgCachedImage : Image
    {
        [TypeConverter(typeof(FFImageLoading.Forms.ImageSourceConverter))]
        public new ImageSource Source
        {
            get => base.Source;
            set => base.Source = value;
        }
    }

    public static class SvgImageSource
    {
        public static ImageSource FromResource(string resource, Assembly resolvingAssembly) =>
            ImageSource.FromResource(resource, resolvingAssembly);
    }
}
