/*
 * Converts app framework properties into Android objects, and toggles views and the soft keyboard.
 * Bitmap and BitmapWithTint decode image bytes once per key and keep the result in the static
 * BitmapCache, with InitLock guarding writes. Both methods check the cache, then take the lock,
 * then check again. Nothing shown here ever removes an entry. The Fragment overload of
 * HideSoftwareKeyboard forwards to the Activity overload.
 */
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Graphics;
using Android.Views;
using Android.Views.InputMethods;
using Android.Widget;
using SPOT.AppFramework;
using Color = Android.Graphics.Color;

namespace SPOT.Mobile.Client.Android.Code.Extension
{
    public static class AppFrameworkExtensions
    {
        /// <summary>
        /// Passes the property's Value straight to the Android Color constructor, which reads it as
        /// a packed ARGB integer.
        /// </summary>
        public static Color Color(this ColorProperty c)
        {
            return new Color(c.Value);
        }

        public static object InitLock = new object();
        /// <summary>
        /// Shared by both bitmap methods. Plain decodes are keyed by image path, and tinted ones by
        /// "path:argb", so each tint of one image takes its own entry.
        /// </summary>
        public static Dictionary<string, Bitmap> BitmapCache = new Dictionary<string, Bitmap>();

        public static Bitmap Bitmap(this ImageProperty image)
        {
            // A missing image or image value returns null and stores nothing in the cache.
            if (image?.Value == null)
                return null;

            // The first check skips the lock when the entry already exists. The second check
            // inside the lock stops two threads that both missed from decoding the same bytes
            // twice.
            if (BitmapCache.ContainsKey(image.Path) == false)
            {
                lock (InitLock)
                {
                    if (BitmapCache.ContainsKey(image.Path) == false)
                    {
                        BitmapCache[image.Path] =
                            BitmapFactory.DecodeByteArray(image.Value.ImageBytes, 0, image.Value.ImageBytes.Length);
                    }
                }
            }
            return BitmapCache[image.Path];
        }

        public static Bitmap BitmapWithTint(this ImageProperty image, Color tintColor)
        {
            if (image?.Value == null)
                return null;

            // For example, path "img/a.png" with opaque red gives ToArgb() = -65536, so the key is
            // "img/a.png:-65536".
            var tintKey = string.Format("{0}:{1}", image.Path, tintColor.ToArgb());
            if (BitmapCache.ContainsKey(tintKey) == false)
            {
                lock (InitLock)
                {
                    if (BitmapCache.ContainsKey(tintKey) == false)
                    {
                        var bitmap = BitmapFactory.DecodeByteArray(image.Value.ImageBytes, 0, image.Value.ImageBytes.Length);
                        var paintTint = new Paint();
                        // SrcAtop draws the tint colour only where the source has pixels, so the
                        // image keeps its alpha shape but takes a single colour.
                        paintTint.SetColorFilter(new PorterDuffColorFilter(tintColor, PorterDuff.Mode.SrcAtop));
                        // A new ARGB_8888 bitmap the size of the decoded one is the drawing
                        // target. Only this tinted copy is cached, not the decoded original.
                        var blackAndWhiteBitmap = global::Android.Graphics.Bitmap.CreateBitmap(bitmap.Width, bitmap.Height, global::Android.Graphics.Bitmap.Config.Argb8888);
                        var c = new Canvas(blackAndWhiteBitmap);
                        c.DrawBitmap(bitmap, 0, 0, paintTint);
                        BitmapCache[tintKey] = blackAndWhiteBitmap;
                        // On first creation the result returns from inside the lock; later calls
                        // read it from the cache below.
                        return blackAndWhiteBitmap;
                    }
                }
            }
            return BitmapCache[tintKey];
        }

        public static void Show(this View view, bool isShow = true)
        {
            if (isShow)
                view.Visibility = ViewStates.Visible;
            else
                view.Visibility = ViewStates.Gone;
        }

        public static void ShowIfTextExist(this TextView view, string text)
        {
            view.Text = text;
            // Null or empty text sets the view to Gone, so it takes no layout space; the text is
            // assigned either way.
            view.Show(!string.IsNullOrEmpty(text));
        }

        public static void HideSoftwareKeyboard(this Activity activity)
        {
            var inputMethodManager = (InputMethodManager) activity.GetSystemService
                (Context.InputMethodService);
            var currentFocus = activity.CurrentFocus;
            // HideSoftInputFromWindow needs a window token, so when nothing has focus a new View
            // is created to read one from.
            if (currentFocus == null)
                currentFocus = new View(activity);
            inputMethodManager.HideSoftInputFromWindow(currentFocus.WindowToken,
                HideSoftInputFlags.None);
        }


        public static void HideSoftwareKeyboard(this Fragment fragment)
        {
            var activity = fragment.Activity;
            // A fragment with no Activity returns without doing anything.
            if (activity == null)
                return;
            activity.HideSoftwareKeyboard();
        }
    }
}
