/*
 * Holds one welcome slide's content: foreground and background bitmaps, a page type, and title,
 * bold title part and description text, which default to empty strings rather than null.
 */
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using Android.Widget;
using Android.Graphics;
using Exception = System.Exception;
using Android.Runtime;
using Java.Lang;
using Android.Support.V4.View;

namespace SPOT.Mobile.Client.Android.UI.Login.Model
{
    public class SliderPageModel : Object
    {
        public Bitmap Image { get; set; }
        public Bitmap BackgroundImage { get; set; }
        public SliderPageModelType Type { get; set; }

        /// <summary>
        /// Main maps to the main slide layout; every other type uses the steps layout.
        /// </summary>
        public int GetLayout()
        {
            if (Type == SliderPageModelType.Main)
            {
                return Resource.Layout.item_slider_main;
            }

            return Resource.Layout.item_slider_steps;
        }

        public string Title { get; set; } = "";
        public string TitleBoldPart { get; set; } = "";
        public string Description { get; set; } = "";
    }
}
