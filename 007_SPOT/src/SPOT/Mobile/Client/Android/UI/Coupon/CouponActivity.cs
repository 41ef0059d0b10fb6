using System.Collections.Generic;
using Android.App;
using Android.OS;
using Android.Support.V4.View;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using FragmentManager = Android.Support.V4.App.FragmentManager;
using FragmentPagerAdapter = Android.Support.V4.App.FragmentPagerAdapter;
using SupportFragment = Android.Support.V4.App.Fragment;

namespace SPOT.Mobile.Client.Android.UI.Coupon
{
    [Activity(Label = "CouponActivity")]
    public class CouponActivity : AuthorizeActivity
    {
        private readonly List<CouponPageFragment> _pages = new List<CouponPageFragment>();
        private readonly List<TextView> _tabs = new List<TextView>();
        private ViewPager _viewPager;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Coupons.ViewTitle.Value;
            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.CouponActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            AddPage(CouponPageFragment.CouponPageType, Resource.Id.tabAvailableCoupons, Settings.Views.Coupons.AvailableCouponsTabTitle.Value);
            var historyTab = FindViewById<TextView>(Resource.Id.tabRedeemedCoupons);
            if (Settings.Views.Coupons.RedeemedCouponsTabHidden.Value)
            {
                historyTab.Visibility = ViewStates.Gone;
            }
            else
            {
                AddPage(CouponPageFragment.HistoryPageType, Resource.Id.tabRedeemedCoupons, Settings.Views.Coupons.RedeemedCouponsTabTitle.Value);
            }

            _viewPager = FindViewById<ViewPager>(Resource.Id.couponViewPager);
            _viewPager.Adapter = new CouponPagerAdapter(SupportFragmentManager, _pages);
            _viewPager.PageSelected += (sender, args) => SelectTab(args.Position);
            SelectTab(0);
        }

        private void AddPage(int type, int tabId, string title)
        {
            var page = CouponPageFragment.Create(type);
            // A redeemed coupon leaves the available list for the history: every page loads again when shown.
            page.CouponEvent += (sender, redeemedOn) =>
            {
                _pages.ForEach(p => p.NeedLoad = true);
                redeemedOn.Reload();
            };
            _pages.Add(page);

            var position = _tabs.Count;
            var tab = FindViewById<TextView>(tabId);
            tab.Text = title;
            tab.Click += (sender, args) => _viewPager.CurrentItem = position;
            _tabs.Add(tab);
        }

        private void SelectTab(int position)
        {
            var appearance = Settings.Views.General.TabAppearance;
            for (var i = 0; i < _tabs.Count; i++)
            {
                var selected = i == position;
                _tabs[i].SetFrameworkLabelAttributes(_tabs[i].Text, appearance.TabEntryFont,
                    selected ? appearance.TabEntrySelectedForegroundColor : appearance.TabEntryStandardForegroundColor);
                _tabs[i].SetBackgroundColor((selected ? appearance.TabEntrySelectedBackgroundColor : appearance.TabEntryStandardBackgroundColor).Color());
            }
        }

        private class CouponPagerAdapter : FragmentPagerAdapter
        {
            private readonly List<CouponPageFragment> _pages;

            public CouponPagerAdapter(FragmentManager fragmentManager, List<CouponPageFragment> pages) : base(fragmentManager)
            {
                _pages = pages;
            }

            public override int Count => _pages.Count;

            public override SupportFragment GetItem(int position)
            {
                return _pages[position];
            }
        }
    }
}
