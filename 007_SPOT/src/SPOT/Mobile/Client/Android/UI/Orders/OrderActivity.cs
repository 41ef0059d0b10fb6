/*
 * Shows the order lists as swipeable ViewPager pages with a tab indicator. Normally it adds up to
 * three tabs (in process, ready for pickup, picked up), and skips any tab that its settings flag
 * hides. When the launching intent carries the show-only-ready flag, it shows only the ready tab,
 * hides the indicator and takes its title from the intent when one is given. Callers use the
 * static helpers to write and read those two intent extras, so both sides use the same keys.
 */
using System;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Support.V4.View;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Widget.Adapter;
using SPOT.Mobile.Client.Android.UI.Widget.ViewPagerIndicator;

namespace SPOT.Mobile.Client.Android.UI.Orders
{
    [Activity(Label = "OrderActivity")]
    public class OrderActivity : AuthorizeActivity
    {
        private TabPageAdapter _adapter;
        private TabPageIndicator _viewTabPageIndicator;
        /// <summary>
        /// Intent extra keys shared by the static setters and getters below, so the writer and the
        /// reader always agree on the names.
        /// </summary>
        private static string _showOnlyReadyOrderArgs = "_showOnlyReadyOrderArgs";
        private static string _titleResourceIdArgs = "_titleResourceIdArgs";

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Orders.ViewTitle;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.Order_Activity);
            ResourceHelpers.SetFrameworkImage(FindViewById<LinearLayout>(Resource.Id.Content), Settings.Views.General.BackgroundImage);

            var viewPager = (ViewPager) FindViewById(Resource.Id.ViewPage);
            var listFragmentAdapter = new JavaList<ITabPageSourceItem>();
            var showOnlyReadyOrder = GetShowOnlyReadyOrderFromIntent(Intent);
            if (showOnlyReadyOrder)
            {
                var title = GetTitleFromIntent(Intent);
                // A null or empty title from the intent falls back to the configured
                // store-selection caption.
                Title = !string.IsNullOrEmpty(title) ? title : Settings.Views.Orders.SelectStoreCaption;
                FindViewById(Resource.Id.CollectionPageIndicator).Visibility = ViewStates.Gone;
                listFragmentAdapter.Add(OrderReadyForPickupFragment.GetTabPageSourceItem());
            }
            else
            {
                if (!Settings.Views.Orders.InProcessHidden)
                    listFragmentAdapter.Add(OrderInProcessFragment.GetTabPageSourceItem());
                if (!Settings.Views.Orders.ReadyHidden)
                    listFragmentAdapter.Add(OrderReadyForPickupFragment.GetTabPageSourceItem());
                if (!Settings.Views.Orders.ReturnedHidden)
                    listFragmentAdapter.Add(OrderPickedUpFragment.GetTabPageSourceItem());
            }

            // Keeps every page attached, so swiping between tabs never tears down a page that is
            // out of view.
            viewPager.OffscreenPageLimit = listFragmentAdapter.Count;
            _adapter = new TabPageAdapter(FragmentManager, listFragmentAdapter);
            viewPager.Adapter = _adapter;
            // Starts on the second page, which is the ready tab when all three tabs are shown.
            // ViewPager clamps this to page 0 when only one tab was added.
            viewPager.CurrentItem = 1;
            _viewTabPageIndicator = FindViewById<TabPageIndicator>(Resource.Id.CollectionPageIndicator);
            _viewTabPageIndicator.SetViewPager(viewPager);

            LeftIcon = LeftIconType.Back;
            SetActionBar();
        }

        /// <summary>
        /// Back only closes this activity and does not call the base handler.
        /// </summary>
        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            Finish();
        }

        public static void SetShowOnlyReadyOrderToIntent(Intent intent)
        {
            intent.PutExtra(_showOnlyReadyOrderArgs, true);
        }

        public static void SetTitleToIntent(Intent intent, string title)
        {
            intent.PutExtra(_titleResourceIdArgs, title);
        }

        public static bool GetShowOnlyReadyOrderFromIntent(Intent intent)
        {
            return intent.GetBooleanExtra(_showOnlyReadyOrderArgs, false);
        }

        public static string GetTitleFromIntent(Intent intent)
        {
            return intent.GetStringExtra(_titleResourceIdArgs);
        }
    }
}
