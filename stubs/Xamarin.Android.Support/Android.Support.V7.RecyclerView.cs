// Stand-in for the Android Support Library v7 RecyclerView (Xamarin.Android.Support.v7.RecyclerView): a recycler view
// asks its adapter for the item count, creates a view holder for each item (by its view type, reusing the holders of
// the last layout) and binds it, as Android does when it lays the list out; the item views are its children. It lays
// out when a person looks at it or taps a row, after the adapter's data changed. No scrolling: every row is laid out.
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Util;
using Android.Views;

namespace Android.Support.V7.Widget
{
    using View = Android.Views.View;

    public class RecyclerView : ViewGroup
    {
        public const int NoPosition = -1;

        readonly List<ViewHolder> holders = new List<ViewHolder>();
        Adapter adapter;
        LayoutManager layoutManager;
        bool stale = true;

        public RecyclerView(Context context) : base(context)
        {
        }

        public RecyclerView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public bool HasFixedSize { get; set; }

        public void SetAdapter(Adapter adapter)
        {
            this.adapter?.Views.Remove(this);
            this.adapter = adapter;
            adapter?.Views.Add(this);
            foreach (var holder in holders)
            {
                holder.AdapterPosition = NoPosition;
            }
            holders.Clear();
            RemoveAllViews();
            stale = true;
        }

        // Without a layout manager Android lays out no rows.
        public void SetLayoutManager(LayoutManager layout)
        {
            layoutManager = layout;
            stale = true;
        }

        public void SetItemAnimator(ItemAnimator animator)
        {
        }

        internal void DataSetChanged() => stale = true;

        // Binds every item to a holder: one of the last layout's of the same view type, else a new one from the adapter.
        void LayoutRows()
        {
            if (!stale)
            {
                return;
            }
            stale = false;
            var recycled = holders.ToList();
            holders.Clear();
            RemoveAllViews();
            var count = layoutManager == null ? 0 : adapter?.ItemCount ?? 0;
            for (int position = 0; position < count; position++)
            {
                var type = adapter.GetItemViewType(position);
                var holder = recycled.FirstOrDefault(h => h.ItemViewType == type);
                if (holder != null)
                {
                    recycled.Remove(holder);
                }
                else
                {
                    holder = adapter.OnCreateViewHolder(this, type);
                    holder.ItemViewType = type;
                }
                holder.AdapterPosition = position;
                adapter.OnBindViewHolder(holder, position);
                if (holder.ItemView.Parent is ViewGroup parent)
                {
                    parent.RemoveView(holder.ItemView);
                }
                AddView(holder.ItemView);
                holders.Add(holder);
            }
            foreach (var holder in recycled)
            {
                holder.AdapterPosition = NoPosition;
            }
        }

        internal override IEnumerable<View> Shown
        {
            get
            {
                LayoutRows();
                return base.Shown;
            }
        }

        internal override bool RowsAreItems => true;

        internal override bool TapRow(int position)
        {
            LayoutRows();
            return base.TapRow(position);
        }

        public abstract class Adapter : Java.Lang.Object
        {
            internal readonly List<RecyclerView> Views = new List<RecyclerView>();

            public abstract int ItemCount { get; }
            public abstract ViewHolder OnCreateViewHolder(ViewGroup parent, int viewType);
            public abstract void OnBindViewHolder(ViewHolder holder, int position);
            public virtual int GetItemViewType(int position) => 0;
            public virtual long GetItemId(int position) => NoPosition;

            // The recycler views showing this adapter lay their rows out again.
            public void NotifyDataSetChanged()
            {
                foreach (var view in Views)
                {
                    view.DataSetChanged();
                }
            }

            // A moved item: the rows are laid out again in the data's new order.
            public void NotifyItemMoved(int fromPosition, int toPosition) => NotifyDataSetChanged();
        }

        public abstract class ViewHolder : Java.Lang.Object
        {
            protected ViewHolder(View itemView)
            {
                ItemView = itemView ?? throw new ArgumentException("itemView may not be null");
            }

            public View ItemView { get; set; }

            // The item the holder is bound to, or NoPosition.
            public int AdapterPosition { get; internal set; } = NoPosition;
            internal int ItemViewType { get; set; }
        }

        public abstract class LayoutManager : Java.Lang.Object
        {
        }

        public abstract class ItemAnimator : Java.Lang.Object
        {
        }
    }

    // Rows one after another; the stand-in has no geometry, so a layout manager only lets the rows be laid out.
    public class LinearLayoutManager : RecyclerView.LayoutManager
    {
        public LinearLayoutManager(Context context)
        {
        }
    }

    public class StaggeredGridLayoutManager : RecyclerView.LayoutManager
    {
        public const int Horizontal = 0;
        public const int Vertical = 1;

        public StaggeredGridLayoutManager(int spanCount, int orientation)
        {
        }
    }

    // Changes to the rows are not animated: nothing is drawn.
    public class DefaultItemAnimator : RecyclerView.ItemAnimator
    {
    }
}
