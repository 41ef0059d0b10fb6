/*
 * Android renderers for two custom controls. CustomImageButtonRenderer turns the button's file
 * image source into a drawable resource id by finding a Resource.Drawable field with the same
 * name. It then draws that drawable above the button text, sized from the element's width and
 * height requests converted to pixels and optionally tinted, and redraws it when the image source
 * or tint color changes. DropShadowFrameRenderer copies the frame's Elevation onto the native
 * views when an element is attached and whenever that property changes.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using Android.Animation;
using Android.Content;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Runtime;
using Android.Views;
using AndroidX.Core.View;
using SPOT.App.Controls;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;
using Xamarin.Forms.Platform.Android.AppCompat;
using ButtonRenderer = Xamarin.Forms.Platform.Android.AppCompat.ButtonRenderer;
using FrameRenderer = Xamarin.Forms.Platform.Android.AppCompat.FrameRenderer;
using ViewRenderer = Xamarin.Forms.Platform.Android.AppCompat.ViewRenderer;
using AView = Android.Views.View;

namespace SPOT.App.Android.Controls
{
    public class CustomImageButtonRenderer : ButtonRenderer
    {
        bool _isDisposed;
        /// <summary>
        /// Shared by every instance; Single.MinValue marks a density that has not been read yet,
        /// which RequestToPixels checks before converting.
        /// </summary>
        private static Single _density = Single.MinValue;
        /// <summary>
        /// Drawable resource id to show; -1 means none has been resolved, and UpdateBitmap then
        /// returns without drawing.
        /// </summary>
        private int imageResourceId = -1;

        public CustomImageButtonRenderer(Context context) : base(context)
        {
            
        }

        protected override void Dispose(bool disposing)
        {
            // Stops the base disposal from running a second time when Dispose is called again.
            if (_isDisposed)
            {
                return;
            }

            _isDisposed = true;

            base.Dispose(disposing);
        }

        protected override void OnElementChanged(ElementChangedEventArgs<Button> e)
        {
            base.OnElementChanged(e);

            // Refreshes the shared density each time an element is attached, so later size
            // conversions use this display's scale.
            _density = Resources.DisplayMetrics.Density;
            //Find the drawable resource id
            var image = (((BindableObject)Element).GetValue(Xamarin.Forms.Button.ImageSourceProperty) as FileImageSource)?.File.Split(".")[0];
            // The file name is cut at its first dot, so "icon.png" becomes "icon", and that text
            // must equal a field name in Resource.Drawable for the lookup below.
            if (!string.IsNullOrEmpty(image))
            {
                // Reflection finds the generated field with that name and reads its constant value
                // as the resource id.
                imageResourceId = (int)typeof(Resource.Drawable).GetFields().FirstOrDefault(f => f.Name == image).GetRawConstantValue();
                UpdateBitmap();
            }
            // Requires the element to be a CustomButton; passes its TextAllCaps setting to the
            // native button.
            Control.SetAllCaps(((CustomButton)Element).TextAllCaps);
        }

        protected override void OnElementPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            base.OnElementPropertyChanged(sender, e);
            // A new image source has to be resolved to a resource id again before redrawing, while
            // a tint change below reuses the current id.
            if (e.PropertyName == Xamarin.Forms.Button.ImageSourceProperty.PropertyName)
            {
                //ST-2558 fix for Scandit License toggle graphic not updating
                var image = (((BindableObject)Element).GetValue(Xamarin.Forms.Button.ImageSourceProperty) as FileImageSource).File.Split(".")[0];
                imageResourceId = (int)typeof(Resource.Drawable).GetFields().FirstOrDefault(f => f.Name == image).GetRawConstantValue();
                UpdateBitmap();
            }
            else if (e.PropertyName == CustomButton.TintColorProperty.PropertyName)
            {
                UpdateBitmap();
            }
        }

        private void UpdateBitmap()
        {
            if (imageResourceId == -1)
            {
                return;
            }
            var resource = this.Context.GetDrawable(imageResourceId);
            var element = (CustomButton)Element;

            // Scale it
            using (var img = GetScaleDrawable(resource, (int)element.WidthRequest, (int)element.HeightRequest))
            {
                //cast to intbecause the image is in a rectangular form, otherwise the fraction of origingal image padding is translated into the width or height request.
                if(element.TintColor != Xamarin.Forms.Color.Default)
                {
                    // SrcAtop paints the tint only where the image already has pixels and keeps
                    // its transparent areas; Color.Default means no tint is applied.
                    var colorfilter = new PorterDuffColorFilter(element.TintColor.ToAndroid(), PorterDuff.Mode.SrcAtop);
                    img.SetColorFilter(colorfilter);
                }
                
                // The element's padding is truncated to whole numbers and passed to the native
                // view unconverted.
                Control.SetPadding((int)element.Padding.Left, (int)element.Padding.Top, (int)element.Padding.Right, (int)element.Padding.Bottom);
                // Placing the image in the top slot puts it above the text; Android sizes it from
                // the bounds already set on the drawable.
                Control.SetCompoundDrawables(null, img, null, null);
            }
        }

        private Drawable GetScaleDrawable(Drawable drawable, int width, int height)
        {
            var weight = 100f;
            var scaledDrawable = new ScaleDrawable(drawable, GravityFlags.NoGravity, weight, weight);

            // The inner drawable is returned rather than the ScaleDrawable, so the displayed size
            // comes only from the bounds set on the next line.
            var wrappedDrawable = scaledDrawable.Drawable;
            // SetCompoundDrawables needs bounds set beforehand; here they are the requested width
            // and height converted to pixels.
            wrappedDrawable.SetBounds(0, 0, RequestToPixels(width), RequestToPixels(height));

            return wrappedDrawable;
        }

        public int RequestToPixels(int sizeRequest)
        {
            // An unset density is read from the display metrics, or taken as 1 when the Resources
            // object or its metrics have no native handle.
            if (_density == Single.MinValue)
            {
                if (Resources.Handle == IntPtr.Zero || Resources.DisplayMetrics.Handle == IntPtr.Zero)
                {
                    _density = 1f;
                }
                else
                {
                    _density = Resources.DisplayMetrics.Density;
                }
            }
            // The product is truncated toward zero: with density 1.5 a request of 25 gives 37.5
            // and returns 37, and with density 2 a request of 24 returns 48.
            return (int)(sizeRequest * _density);
        }
    }

    /// <summary>
	/// The native Android Renderer
	/// </summary>
	public class DropShadowFrameRenderer : FrameRenderer
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="context"></param>
        /// <returns></returns>
        public DropShadowFrameRenderer(Context context) : base(context)
        {

        }

        /// <summary>
        /// Called when the element changes
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        protected override void OnElementChanged(ElementChangedEventArgs<Frame> e)
        {
            base.OnElementChanged(e);

            // Without a new element the renderer is being detached, so there is no elevation to
            // read.
            if (e.NewElement == null)
            {
                return;
            }

            UpdateElevation();
        }

        /// <summary>
        /// Method for updating the Elevation property <see cref="DropShadowFrame.Elevation"/>
        /// </summary>
        private void UpdateElevation()
        {
            // Requires the element to be a DropShadowFrame.
            var dropShadowFrame = (DropShadowFrame)this.Element;
            // An empty StateListAnimator keeps state-driven animations from changing the elevation
            // set below.
            Control.StateListAnimator = new StateListAnimator();
            ViewCompat.SetElevation(this, dropShadowFrame.Elevation);
            ViewCompat.SetElevation(Control, dropShadowFrame.Elevation);
        }

        /// <summary>
        /// Called when a property on the element changes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        /// <returns></returns>
        protected override void OnElementPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            base.OnElementPropertyChanged(sender, e);

            // Matched by literal property name, so only a property called exactly "Elevation"
            // triggers an update.
            if (e.PropertyName == "Elevation")
            {
                UpdateElevation();
            }
        }

    }
}
