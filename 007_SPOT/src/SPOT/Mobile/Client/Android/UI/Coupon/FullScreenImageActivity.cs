/*
 * Opens a screen showing one coupon image: Open puts the coupon instance ID into the intent as a
 * string extra and starts this activity, and FullScreenImageFragment reads it back from the
 * activity's intent.
 */
using System;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Util;
using Android.Views;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Coupon
{
    [Activity(Theme = "@style/MyThemeNoTitle",
        Label = "CouponActivity")]
    public class FullScreenImageActivity : AuthorizeActivity
    {
        /// <summary>
        /// The value is the Guid's string form, which the fragment turns back with Guid.Parse.
        /// </summary>
        public static readonly string CouponInstanceIDArg = "CouponInstanceIDArg";

        public static void Open(Context context, Guid couponInstanceID)
        {
            var intent = new Intent(context, typeof(FullScreenImageActivity));
            intent.PutExtra(CouponInstanceIDArg, couponInstanceID.ToString());

            context.StartActivity(intent);
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            // The title comes from settings and is set before base.OnCreate.
            Title = Settings.Views.Coupons.ViewTitle.Value;
            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.CouponDetailHolder);
        }
    }
}
