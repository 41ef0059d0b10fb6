// Stand-in for the Android Support Library v4's view pager (Xamarin.Android.Support.Core.UI: Android.Support.V4.View):
// a pager asks its adapter for the pages around the current one, as Android does when it lays the pager out, keeps
// them as its children and shows the current page; changing the page tells the page change listeners. No scrolling
// is drawn: a page change ends at once.
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Runtime;
using Android.Util;
using Android.Views;

namespace Android.Support.V4.View
{
    using View = Android.Views.View;

    public abstract class PagerAdapter : Java.Lang.Object
    {
        public abstract int Count { get; }
        public abstract bool IsViewFromObject(View view, Java.Lang.Object @object);

        public abstract Java.Lang.Object InstantiateItem(ViewGroup container, int position);
        public abstract void DestroyItem(ViewGroup container, int position, Java.Lang.Object @object);

        public virtual void StartUpdate(ViewGroup container)
        {
        }

        public virtual void SetPrimaryItem(ViewGroup container, int position, Java.Lang.Object @object)
        {
        }

        public virtual void FinishUpdate(ViewGroup container)
        {
        }
    }

    public class ViewPager : ViewGroup
    {
        public const int ScrollStateIdle = 0;
        public const int ScrollStateSettling = 2;

        readonly SortedDictionary<int, Java.Lang.Object> pages = new SortedDictionary<int, Java.Lang.Object>();
        readonly List<IOnPageChangeListener> listeners = new List<IOnPageChangeListener>();
        PagerAdapter adapter;
        int current;
        bool laidOut;

        public ViewPager(Context context) : base(context)
        {
        }

        public ViewPager(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public event EventHandler<PageScrolledEventArgs> PageScrolled;
        public event EventHandler<PageScrollStateChangedEventArgs> PageScrollStateChanged;
        public event EventHandler<PageSelectedEventArgs> PageSelected;

        // Pages kept on each side of the current one.
        public int OffscreenPageLimit { get; set; } = 1;
        public int ScrollX { get; private set; }
        public int ScrollY { get; private set; }

        public PagerAdapter Adapter
        {
            get => adapter;
            set
            {
                if (adapter != null)
                {
                    adapter.StartUpdate(this);
                    foreach (var page in pages)
                    {
                        adapter.DestroyItem(this, page.Key, page.Value);
                    }
                    adapter.FinishUpdate(this);
                    pages.Clear();
                }
                adapter = value;
                current = 0;
                if (laidOut)
                {
                    laidOut = false;
                    Layout();
                }
                else
                {
                    // The first layout comes after the current message, as Android's first traversal does.
                    Post(Layout);
                }
            }
        }

        // Set after the first layout, the page changes as a finished smooth scroll.
        public int CurrentItem
        {
            get => current;
            set => SetCurrentItem(value, laidOut);
        }

        public void SetCurrentItem(int item, bool smoothScroll)
        {
            if (adapter == null || adapter.Count <= 0)
            {
                return;
            }
            item = Math.Max(0, Math.Min(item, adapter.Count - 1));
            var selected = item != current;
            if (!laidOut)
            {
                current = item;
                if (selected)
                {
                    DispatchSelected(item);
                }
                return;
            }
            if (!selected && pages.Count > 0)
            {
                return;
            }
            current = item;
            Populate();
            if (smoothScroll)
            {
                DispatchScrollState(ScrollStateSettling);
            }
            if (selected)
            {
                DispatchSelected(item);
            }
            DispatchScrolled(item);
            if (smoothScroll)
            {
                DispatchScrollState(ScrollStateIdle);
            }
        }

        public void AddOnPageChangeListener(IOnPageChangeListener listener) => listeners.Add(listener);

        public override void ScrollTo(int x, int y)
        {
            ScrollX = x;
            ScrollY = y;
        }

        void Layout()
        {
            if (laidOut || adapter == null)
            {
                return;
            }
            laidOut = true;
            Populate();
            DispatchScrolled(current);
        }

        // The pages from OffscreenPageLimit before the current one to as many after it; the others are destroyed.
        void Populate()
        {
            adapter.StartUpdate(this);
            var limit = Math.Max(1, OffscreenPageLimit);
            var first = Math.Max(0, current - limit);
            var last = Math.Min(adapter.Count - 1, current + limit);
            foreach (var page in pages.Where(p => p.Key < first || p.Key > last).ToList())
            {
                adapter.DestroyItem(this, page.Key, page.Value);
                pages.Remove(page.Key);
            }
            foreach (var position in Enumerable.Range(first, Math.Max(0, last - first + 1)).OrderBy(p => p != current))
            {
                if (!pages.ContainsKey(position))
                {
                    pages[position] = adapter.InstantiateItem(this, position);
                }
            }
            adapter.SetPrimaryItem(this, current, pages.TryGetValue(current, out var primary) ? primary : null);
            adapter.FinishUpdate(this);
        }

        void DispatchSelected(int position)
        {
            foreach (var listener in listeners.ToList())
            {
                listener.OnPageSelected(position);
            }
            PageSelected?.Invoke(this, new PageSelectedEventArgs(position));
        }

        void DispatchScrolled(int position)
        {
            foreach (var listener in listeners.ToList())
            {
                listener.OnPageScrolled(position, 0, 0);
            }
            PageScrolled?.Invoke(this, new PageScrolledEventArgs(position, 0, 0));
        }

        void DispatchScrollState(int state)
        {
            foreach (var listener in listeners.ToList())
            {
                listener.OnPageScrollStateChanged(state);
            }
            PageScrollStateChanged?.Invoke(this, new PageScrollStateChangedEventArgs(state));
        }

        // A person sees the current page.
        internal override IEnumerable<View> Shown
        {
            get
            {
                Layout();
                var shown = base.Shown;
                return adapter != null && pages.TryGetValue(current, out var page) ? shown.Where(v => adapter.IsViewFromObject(v, page)).ToList() : shown;
            }
        }

        public interface IOnPageChangeListener : IJavaObject
        {
            void OnPageScrollStateChanged(int state);
            void OnPageScrolled(int position, float positionOffset, int positionOffsetPixels);
            void OnPageSelected(int position);
        }

        public class PageScrolledEventArgs : EventArgs
        {
            public PageScrolledEventArgs(int position, float positionOffset, int positionOffsetPixels)
            {
                Position = position;
                PositionOffset = positionOffset;
                PositionOffsetPixels = positionOffsetPixels;
            }

            public int Position { get; }
            public float PositionOffset { get; }
            public int PositionOffsetPixels { get; }
        }

        public class PageScrollStateChangedEventArgs : EventArgs
        {
            public PageScrollStateChangedEventArgs(int state)
            {
                State = state;
            }

            public int State { get; }
        }

        public class PageSelectedEventArgs : EventArgs
        {
            public PageSelectedEventArgs(int position)
            {
                Position = position;
            }

            public int Position { get; }
        }
    }
}
