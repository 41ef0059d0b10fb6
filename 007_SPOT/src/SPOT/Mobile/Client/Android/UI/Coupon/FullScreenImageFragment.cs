/*
 * Shows one coupon image full screen with PhotoViewAttacher zoom. OnCreateView inflates the view,
 * wraps the ImageView in the attacher and then calls RestoreFromModel, which reads the coupon
 * instance ID from the host activity's intent and fetches the image. The fetch tries the cache
 * alone first, falls back to UseCacheIfAvailable, and decodes the base64 data. The bitmap is set
 * on the UI thread. The ImageView and the attacher must exist before RestoreFromModel runs,
 * because the callback uses both.
 */
using System;
using Android.Graphics;
using Android.OS;
using Android.Support.V4.App;
using Android.Views;
using Android.Widget;
using ImageViews.Photo;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;


namespace SPOT.Mobile.Client.Android.UI.Coupon
{
    public class FullScreenImageFragment : RestoreFragment<string>
    {
        ImageView imageView;

        PhotoViewAttacher attacher;


        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
        }

        protected override void RestoreFromModel()
        {
            // Model holds the same ID string the fetch below uses.
            Model = Activity.Intent.GetStringExtra(FullScreenImageActivity.CouponInstanceIDArg);

            var couponInstanceId = Activity.Intent.GetStringExtra(FullScreenImageActivity.CouponInstanceIDArg);
            // Returns without a request when NullIfEmpty gives null, leaving the image empty.
            if(couponInstanceId.NullIfEmpty() == null) return;

            GetCouponImage(

                new GetCouponImageArgs() { CouponInstanceID = Guid.Parse(couponInstanceId) },
                bitmap =>
                {
                    Activity.RunOnUiThread(() =>
                    {
                        // The bitmap is set on the UI thread, and Update makes the attacher work
                        // from the new image.
                        imageView.SetImageBitmap(bitmap);
                        attacher.Update();
                    });
                });
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.CouponDetailDialog, container, false);
            imageView = view.FindViewById<ImageView>(Resource.Id.CouponDetailContents);
            attacher = new PhotoViewAttacher(imageView);
            // Runs after imageView and attacher are assigned, because the callback uses both.
            RestoreFromModel();
            return view;
        }



        /// <summary>
        /// Unlike the list page's fetcher, it decodes before calling the handler and leaves the
        /// thread switch to the caller. Any failure is swallowed and the handler is not called, so
        /// no image appears.
        /// </summary>
        private async void GetCouponImage(GetCouponImageArgs args, Action<Bitmap> handler)
        {
            try
            {
                GetCouponImageReturnObject couponImage = null;
                CouponService couponService = FragmentWithContextProperty.VELRENIAApp.Services.Coupon;
                try
                {
                    await couponService.GetCouponImage(args, result => couponImage = result, CachePolicy.UseCacheOnly);
                }
                catch (Core.Services.SPOTAPI.SPOTAPINetworkConnectException)
                {
                    // Nothing cached yet: the next step asks the server.
                }
                if (string.IsNullOrEmpty(couponImage?.ImageBase64))
                {
                    await couponService.GetCouponImage(args, result => couponImage = result, CachePolicy.UseCacheIfAvailable);
                }

                // A failed decode passes a null bitmap to the handler.
                handler(GetImageFromBase64(couponImage.ImageBase64));
            }
            catch (Exception)
            {
            }


        }

        /// <summary>
        /// Returns null for null or invalid base64 data, or for bytes BitmapFactory cannot decode.
        /// </summary>
        private Bitmap GetImageFromBase64(string data)
        {
            try
            {
                var imageBytes = Convert.FromBase64String(data);
                Bitmap bitmap = BitmapFactory.DecodeByteArray(imageBytes, 0, imageBytes.Length);

                return bitmap;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Divides by the display density and truncates: 301 px at density 3 gives 100.
        /// </summary>
        private int ConvertPixelsToDp(float pixelValue)
        {
            var dp = (int)((pixelValue) / Resources.DisplayMetrics.Density);
            return dp;
        }
    }
}
