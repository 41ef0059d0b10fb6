/*
 * XAML markup extension that loads the Source string as an embedded image resource from the
 * assembly containing this class.
 */
using System;
using System.Reflection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace SPOT.App
{
    [ContentProperty(nameof(Source))]
    public class ImageResourceExtension : IMarkupExtension
    {
        #region Implementations

        public string Source { get; set; }

        public object ProvideValue(IServiceProvider serviceProvider)
        {
            // A null or empty Source yields null, so the image gets no source.
            if (String.IsNullOrEmpty(Source))
            {
                return null;
            }

            return ImageSource.FromResource(Source, typeof(ImageResourceExtension).GetTypeInfo().Assembly);
        }

        #endregion
    }
}
