// Stand-in for ImageViews.Photo.PhotoViewAttacher (PhotoView's Xamarin binding): pinch, double-tap and drag zooming of an
// ImageView. The stand-in's screen has no gestures and draws nothing, so the image stays at its fitted size.
using Android.Widget;

namespace ImageViews.Photo
{
    public class PhotoViewAttacher : Java.Lang.Object
    {
        // The attacher places the image itself, through the view's matrix.
        public PhotoViewAttacher(ImageView imageView)
        {
            imageView.SetScaleType(ImageView.ScaleType.Matrix);
        }

        // After the image changes it is fitted anew, at zoom 1: where it already is, with no gestures to zoom it.
        public void Update()
        {
        }
    }
}
