/*
 * Two ViewPager adapters turn the same list of SliderPageModel pages into views.
 * BackgroundSlideAdapter makes one full-screen picture per page. SlideAdapter inflates a layout
 * per page and fills in a styled title, a description and an image. Each adapter adds the view it
 * creates to the container, returns that same view as the page key and removes it again in
 * DestroyItem, which is why IsViewFromObject can compare by equality. Page count comes straight
 * from the list, so two pagers given one list have matching page indexes.
 */
using SPOT.Mobile.Client.Android.UI.Login.Model;
using Android.Support.V4.View;
using SPOT.Mobile.Client.AppFramework;
using System.Collections.Generic;
using Android.Content;
using Android.Widget;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using Android.Views;
using SPOT.Mobile.Client.Android.Code;
using Object = Java.Lang.Object;

namespace SPOT.Mobile.Client.Android.UI.Login.Adapter
{
    public class BackgroundSlideAdapter : PagerAdapter
    {
        private readonly Context _context;
        private static AppSettings Settings => AndroidApp.Settings;

        private IList<SliderPageModel> Items { get; }

        public BackgroundSlideAdapter(Context context, IList<SliderPageModel> items)
        {
            _context = context;
            Items = items;
        }

        public override Object InstantiateItem(ViewGroup container, int position)
        {
            var item = Items[position];

            ImageView background = new ImageView(_context);
            background.LayoutParameters = new ViewGroup.LayoutParams(ViewGroup.LayoutParams.MatchParent, ViewGroup.LayoutParams.MatchParent);
            // FitXy stretches the bitmap to fill both width and height, so its aspect ratio is not
            // kept.
            background.SetScaleType(ImageView.ScaleType.FitXy);
            background.SetImageBitmap(item.BackgroundImage);

            container.AddView(background);

            return background;
        }

        public override void DestroyItem(ViewGroup container, int position, Object objectValue)
        {
            container.RemoveView((View)objectValue);
        }

        public override bool IsViewFromObject(View view, Object objectValue)
        {
            return view.Equals(objectValue);
        }

        public override int Count => Items.Count;
    }

    public class SlideAdapter : PagerAdapter
    {
        private readonly Context _context;
        private static AppSettings Settings => AndroidApp.Settings;

        private IList<SliderPageModel> Items { get; }

        public SlideAdapter(Context context, IList<SliderPageModel> items)
        {
            _context = context;
            Items = items;
        }

        public override Object InstantiateItem(ViewGroup container, int position)
        {
            var item = Items[position];

            // The layout resource depends on the page type through GetLayout. Both layouts must
            // contain the title view, since it is used without a null check, while the description
            // view may be absent.
            View layoutImage = LayoutInflater.FromContext(_context).Inflate(item.GetLayout(), null);

            var titleTextView = (TextView)layoutImage.FindViewById(Resource.Id.text_slider_title);
            var descriptionTextView = (TextView)layoutImage.FindViewById(Resource.Id.text_slider_description);

            // The title is styled here with an empty caption; its real text is set further down,
            // once the bold span is built.
            titleTextView.SetFrameworkLabelAttributes(string.Empty,
                Settings.Views.Welcome.FeatureTitleFont,
                Settings.Views.General.PrimaryColor);
            descriptionTextView?.SetFrameworkLabelAttributes(string.Empty,
                Settings.Views.Welcome.FeatureDescriptionFont,
                Settings.Views.General.LabelAppearance.TextColor);
            // With no bitmap, the image view keeps whatever the layout defines.
            if(item.Image != null)
                layoutImage.FindViewById<ImageView>(Resource.Id.image_slider).SetImageBitmap(item.Image);

            var builder = new TextFormatBuilder(item.Title);
            builder.SetStringWithBoldPart(item.TitleBoldPart, _context.Assets);

            // Spannable keeps the bold span that TextFormatBuilder applied to TitleBoldPart.
            titleTextView.SetText(builder.Build(), TextView.BufferType.Spannable);

            descriptionTextView?.SetText(item.Description, TextView.BufferType.Normal);

            container.AddView(layoutImage);

            return layoutImage;
        }

        public override void DestroyItem(ViewGroup container, int position, Object objectValue)
        {
            container.RemoveView((View) objectValue);
        }

        public override bool IsViewFromObject(View view, Object objectValue)
        {
            return view.Equals(objectValue);
        }

        public override int Count => Items.Count;
    }
}
