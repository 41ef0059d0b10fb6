// Stand-in for the Android Support Library v13 (Xamarin.Android.Support.v13): the fragment pager adapter over the
// framework's fragments (Android.App.Fragment), whose pages are added to the pager through the framework manager.
using AndroidDevice;
using Android.Views;

namespace Android.Support.V13.App
{
    public abstract class FragmentPagerAdapter : Android.Support.V4.View.PagerAdapter
    {
        readonly Android.Support.V4.App.FragmentPages pages;

        protected FragmentPagerAdapter(Android.App.FragmentManager fm)
        {
            pages = new Android.Support.V4.App.FragmentPages(fm.Engine, (fragment, shown) =>
            {
                ((Android.App.Fragment)fragment).SetMenuVisibility(shown);
                ((Android.App.Fragment)fragment).UserVisibleHint = shown;
            });
        }

        public abstract Android.App.Fragment GetItem(int position);
        public virtual long GetItemId(int position) => position;

        public override Java.Lang.Object InstantiateItem(ViewGroup container, int position) => (Android.App.Fragment)pages.Instantiate(container, GetItemId(position), () => GetItem(position));
        public override void DestroyItem(ViewGroup container, int position, Java.Lang.Object @object) => pages.Destroy((IFragment)@object);
        public override void SetPrimaryItem(ViewGroup container, int position, Java.Lang.Object @object) => pages.SetPrimary(@object as IFragment);
        public override void FinishUpdate(ViewGroup container) => pages.Finish();
        public override bool IsViewFromObject(View view, Java.Lang.Object @object) => ((IFragment)@object).Record.View == view;
    }
}
