/*
 * Row of tabs that tracks a ViewPager whose adapter is a TabPageAdapter. SetViewPager stores the
 * pager, registers this view as its page change listener and inflates one tab per page, and
 * tapping a tab moves the pager. Scroll and selection events record the current page, reset every
 * tab to unselected and then style the current tab as selected. Each event is also passed on to
 * the listener set through SetOnPageChangeListener.
 */
using System;
using Android.Content;
using Android.Graphics.Drawables;
using Android.OS;
using Android.Runtime;
using Android.Support.V4.View;
using Android.Util;
using Android.Views;
using Android.Widget;
using Java.Lang;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.UI.Widget.Adapter;
using ViewPagerIndicator;
using static Android.Views.ViewGroup;
using static Android.Util.TypedValue;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewPagerIndicator
{
    public class TabPageIndicator : LinearLayout, PageIndicator, ViewPager.IOnPageChangeListener
    {
        #region Fields

        private static AppSettings Settings => AndroidApp.Settings;
        /// <summary>
        /// Holds the tab views in page order, so index i matches adapter position i, which UpdateUI
        /// relies on.
        /// </summary>
        private readonly JavaList<View> _tabViews = new JavaList<View>();
        private ViewPager _viewPager;
        private ViewPager.IOnPageChangeListener _listener;
        private TabPageAdapter _adapter;
        private int _scrollState;
        private int _currentPage;

        #endregion

        #region Constructors

        protected TabPageIndicator(IntPtr javaReference, JniHandleOwnership transfer) : base(javaReference, transfer)
        {
            InitView(Context);
        }

        public TabPageIndicator(Context context) : base(context)
        {
            InitView(context);
        }

        public TabPageIndicator(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            InitView(context);
        }

        public TabPageIndicator(Context context, IAttributeSet attrs, int defStyleAttr) 
            : base(context, attrs, defStyleAttr)
        {
            InitView(context);
        }

        public TabPageIndicator(Context context, IAttributeSet attrs, int defStyleAttr, int defStyleRes) 
            : base(context, attrs, defStyleAttr, defStyleRes)
        {
            InitView(context);
        }

        #endregion

        #region Methods

        private void InitView(Context context)
        {
            // Constructors run before any pager is bound, so they return here without building
            // tabs. SetViewPager builds them later.
            if (this._viewPager == null)
            {
                return;
            }
            var count = this._viewPager.Adapter.Count;

            for (var i = 0; i < count; i++)
            {
                var v = (LinearLayout)Inflate(context, Resource.Layout.ui_tab_entry, null);
                InitView(v, _adapter.GetByPosition(i));

                // A for loop shares one variable across iterations, so each click handler captures
                // its own copy of the index.
                var position = i;
                v.Click += (sender, args) =>
                {
                    _viewPager.CurrentItem = position;
                };

                _tabViews.Add(v);

                // Wrap-content width with weight 1 makes the tabs share the leftover width
                // equally.
                var layoutParams = new LayoutParams(LayoutParams.WrapContent, LayoutParams.WrapContent)
                {
                    Weight = 1
                };
                
                // Every tab except the first gets a 1dp left margin, converted to pixels, which
                // leaves a thin gap between tabs.
                if (i != 0 && i < count)
                {
                    layoutParams.LeftMargin = (int)ApplyDimension(ComplexUnitType.Dip, 1, Resources.DisplayMetrics);
                }

                AddView(v, layoutParams);
            }
        }

        private void InitView(View view, ITabPageSourceItem data)
        {
            var title = view.FindViewById<TextView>(Resource.Id.pager_title);
            title.SetFrameworkLabelAttributes(
                data.Title,
                Settings.Views.General.TabAppearance.TabEntryFont,
                Settings.Views.General.TabAppearance.TabEntryStandardForegroundColor
            );

            SetUnSelected(view, data);
        }

        /// <summary>
        /// In the unselected look the top line is hidden and the bottom layer shows the selected
        /// background. The image, label color and view background use their default values.
        /// </summary>
        private void SetUnSelected(View view, ITabPageSourceItem data)
        {
            var viewLine = view.FindViewById(Resource.Id.pager_layer_top);
            viewLine.Visibility = ViewStates.Gone;
            var layer = view.FindViewById(Resource.Id.pager_layer_bottom);
            layer.Visibility = ViewStates.Visible;
            layer.Background = data.BackgroundSelected.GetButtonBackground();
            var image = view.FindViewById<ImageView>(Resource.Id.pager_image);
            image.SetImageBitmap(data.ImageUnSelected);

            var title = view.FindViewById<TextView>(Resource.Id.pager_title);

            // Passing title.Text back keeps the text and changes only the font and color.
            title.SetFrameworkLabelAttributes(
                title.Text,
                data.LabelFont,
                data.LabelDefault
            );

            view.SetBackgroundColor(data.BackgroundDefault.Color());
        }

        /// <summary>
        /// The selected look mirrors SetUnSelected: the top line shows the selected background and
        /// the bottom layer is removed. The selected image, label color and background are used.
        /// </summary>
        private void SetSelected(View view, ITabPageSourceItem data)
        {
            var viewLine = view.FindViewById(Resource.Id.pager_layer_top);
            viewLine.Visibility = ViewStates.Visible;
            viewLine.Background = data.BackgroundSelected.GetButtonBackground();
            var layer = view.FindViewById(Resource.Id.pager_layer_bottom);
            layer.Visibility = ViewStates.Gone;
            var image = view.FindViewById<ImageView>(Resource.Id.pager_image);
            image.SetImageBitmap(data.ImageSelected);

            var title = view.FindViewById<TextView>(Resource.Id.pager_title);

            title.SetFrameworkLabelAttributes(
                title.Text,
                data.LabelFont,
                data.LabelSelected
            );

            view.SetBackgroundColor(data.BackgroundSelected.Color());
        }

        #endregion

        #region ViewPager.IOnPageChangeListener Members

        public void OnPageScrollStateChanged(int state)
        {
            // Stored so OnPageSelected can tell whether the pager is still moving.
            _scrollState = state;

            _listener?.OnPageScrollStateChanged(state);
        }

        public void OnPageScrolled(int position, float positionOffset, int positionOffsetPixels)
        {
            // During a drag the pager reports the leftmost visible page, so the highlight follows
            // the drag before the selection settles.
            _currentPage = position;
            
            UpdateUI();
            Invalidate();

            _listener?.OnPageScrolled(position, positionOffset, positionOffsetPixels);
        }

        public void OnPageSelected(int position)
        {
            // Restyles only when the pager is idle, because mid-scroll OnPageScrolled already
            // keeps the highlight in step.
            if (_scrollState == ViewPager.ScrollStateIdle)
            {
                _currentPage = position;
                
                UpdateUI();
                Invalidate();
            }

            _listener?.OnPageSelected(position);
        }

        #endregion

        #region ViewPagerIndicator.PageIndicator Members

        public void SetViewPager(ViewPager view)
        {
            // A pager without an adapter is rejected here. An adapter that is not a TabPageAdapter
            // fails the cast below with InvalidCastException.
            if (view.Adapter == null)
            {
                throw new IllegalStateException("ViewPager does not have adapter instance.");
            }

            _viewPager = view;
            _adapter = (TabPageAdapter)_viewPager.Adapter;

            _viewPager.AddOnPageChangeListener(this);

            InitView(Context);

            Invalidate();
        }

        public void SetViewPager(ViewPager view, int initialPosition)
        {
            SetViewPager(view);
            SetCurrentItem(initialPosition);
        }

        /// <summary>
        /// Moves the pager and the highlight together, and throws until SetViewPager has bound a
        /// pager.
        /// </summary>
        public void SetCurrentItem(int item)
        {
            if (_viewPager == null)
            {
                throw new IllegalStateException("ViewPager has not been bound.");
            }

            _viewPager.CurrentItem = item;

            _currentPage = item;

            UpdateUI();

            Invalidate();
        }

        public int GetCurrentItem()
        {
            return _viewPager.CurrentItem;
        }

        public void SetOnPageChangeListener(ViewPager.IOnPageChangeListener listener)
        {
            _listener = listener;
        }

        /// <summary>
        /// Only redraws the view and does not add or remove any of the tabs built by SetViewPager.
        /// </summary>
        public void NotifyDataSetChanged()
        {
            Invalidate();
        }

        /// <summary>
        /// Resets every tab to unselected, then styles the tab at _currentPage as selected, so that
        /// index must fall inside _tabViews. For example, with three tabs and _currentPage 1, tabs
        /// 0 and 2 end up unselected and tab 1 selected.
        /// </summary>
        private void UpdateUI()
        {
            for (var i = 0; i < _tabViews.Count; i++)
            {
                var v = _tabViews[i];
                var data = _adapter.GetByPosition(i);

                SetUnSelected(v, data);
            }

            var current = _tabViews[_currentPage];
            var selectedData = _adapter.GetByPosition(_currentPage);

            SetSelected(current, selectedData);
        }

        #endregion
    }
}
