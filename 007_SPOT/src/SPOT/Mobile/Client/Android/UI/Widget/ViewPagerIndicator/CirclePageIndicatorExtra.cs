using System;
using Android.Content;
using Android.Graphics;
using Android.Runtime;
using Android.Support.V4.View;
using Android.Util;
using Android.Views;
using Java.Lang;
using ViewPagerIndicator;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewPagerIndicator
{
    /// <summary>
    /// A row of circles, one a page of its ViewPager, the current one filled; Extra: a spacing between the circles.
    /// </summary>
    public class CirclePageIndicatorExtra : View, PageIndicator
    {
        private ViewPager _viewPager;
        private ViewPager.IOnPageChangeListener _listener;
        private int _currentPage;
        private float _radius;
        private float _extraSpacing;
        private float _strokeWidth;
        private Color _fillColor;
        private Color _strokeColor;
        private Color _pageColor;

        public CirclePageIndicatorExtra(Context context) : base(context)
        {
        }

        public CirclePageIndicatorExtra(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public void SetRadius(float radius)
        {
            _radius = radius;
            Invalidate();
        }

        public void SetExtraSpacing(float extraSpacing)
        {
            _extraSpacing = extraSpacing;
            Invalidate();
        }

        public void SetFillColor(Color fillColor)
        {
            _fillColor = fillColor;
            Invalidate();
        }

        public void SetStrokeColor(Color strokeColor)
        {
            _strokeColor = strokeColor;
            Invalidate();
        }

        public void SetStrokeWidth(float strokeWidth)
        {
            _strokeWidth = strokeWidth;
            Invalidate();
        }

        public void SetPageColor(Color pageColor)
        {
            _pageColor = pageColor;
            Invalidate();
        }

        #region ViewPagerIndicator.PageIndicator Members

        public void SetViewPager(ViewPager view)
        {
            if (_viewPager == view)
            {
                return;
            }
            if (view.Adapter == null)
            {
                throw new IllegalStateException("ViewPager does not have adapter instance.");
            }

            _viewPager = view;
            _viewPager.AddOnPageChangeListener(this);
            _currentPage = _viewPager.CurrentItem;
            Invalidate();
        }

        public void SetViewPager(ViewPager view, int initialPosition)
        {
            SetViewPager(view);
            SetCurrentItem(initialPosition);
        }

        public void SetCurrentItem(int item)
        {
            if (_viewPager == null)
            {
                throw new IllegalStateException("ViewPager has not been bound.");
            }

            _viewPager.CurrentItem = item;
            _currentPage = item;
            Invalidate();
        }

        public void SetOnPageChangeListener(ViewPager.IOnPageChangeListener listener)
        {
            _listener = listener;
        }

        public void NotifyDataSetChanged()
        {
            Invalidate();
        }

        #endregion

        #region ViewPager.IOnPageChangeListener Members

        public void OnPageScrollStateChanged(int state)
        {
            _listener?.OnPageScrollStateChanged(state);
        }

        public void OnPageScrolled(int position, float positionOffset, int positionOffsetPixels)
        {
            _listener?.OnPageScrolled(position, positionOffset, positionOffsetPixels);
        }

        public void OnPageSelected(int position)
        {
            _currentPage = position;
            Invalidate();

            _listener?.OnPageSelected(position);
        }

        #endregion
    }
}
