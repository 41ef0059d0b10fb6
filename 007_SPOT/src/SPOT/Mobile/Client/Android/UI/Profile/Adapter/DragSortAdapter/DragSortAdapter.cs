using Android.Support.V7.Widget;
using Android.Views;

namespace SPOT.Mobile.Client.Android.UI.Profile.Adapter.DragSortAdapter
{
    /// <summary>
    /// Drag to reorder the rows of a RecyclerView. A long press starts dragging a row (DragViewHolder.StartDrag);
    /// each row the drag enters asks CanMove(from, to), which moves the dragged item there; letting go ends with OnDrop.
    /// While it is dragged the item is known by its id (GetDraggingId), as its position changes with each move.
    /// </summary>
    public abstract class DragSortAdapter : RecyclerView.Adapter
    {
        private const long NoDragging = -1;

        private long _draggingId = NoDragging;

        protected DragSortAdapter(RecyclerView recyclerView)
        {
            recyclerView.Drag += (sender, e) =>
            {
                e.Handled = true;
                if (e.Event.Action == DragAction.Ended && _draggingId != NoDragging)
                {
                    _draggingId = NoDragging;
                    NotifyDataSetChanged();
                    OnDrop();
                }
            };
        }

        /// <summary>The id of the item being dragged, or -1.</summary>
        public long GetDraggingId()
        {
            return _draggingId;
        }

        public abstract int GetPositionForId(long id);

        /// <summary>Moves the item at fromPosition to toPosition when it may go there.</summary>
        public abstract bool CanMove(int fromPosition, int toPosition);

        public virtual void OnDrop()
        {
        }

        internal void StartDrag(DragViewHolder holder)
        {
            if (holder.AdapterPosition == RecyclerView.NoPosition) return;
            _draggingId = GetItemId(holder.AdapterPosition);
            holder.ItemView.StartDrag(null, new View.DragShadowBuilder(holder.ItemView), null, 0);
            NotifyDataSetChanged();
        }

        // The drag entered the target's row: the dragged item moves to its place.
        internal void DragOver(DragViewHolder target)
        {
            if (_draggingId == NoDragging)
            {
                return;
            }

            int fromPosition = GetPositionForId(_draggingId);
            int toPosition = target.AdapterPosition;
            if (fromPosition >= 0 && toPosition >= 0 && fromPosition != toPosition && CanMove(fromPosition, toPosition))
            {
                NotifyItemMoved(fromPosition, toPosition);
            }
        }
    }
}
