using Android.Support.V7.Widget;
using Android.Views;

namespace SPOT.Mobile.Client.Android.UI.Profile.Adapter.DragSortAdapter
{
    /// <summary>
    /// A row of a DragSortAdapter: it can start a drag, and it tells the adapter when a drag enters it.
    /// </summary>
    public class DragViewHolder : RecyclerView.ViewHolder
    {
        private readonly DragSortAdapter _adapter;

        public DragViewHolder(DragSortAdapter adapter, View itemView) : base(itemView)
        {
            _adapter = adapter;
            itemView.Drag += (sender, e) =>
            {
                e.Handled = true;
                if (e.Event.Action == DragAction.Entered)
                {
                    _adapter.DragOver(this);
                }
            };
        }

        public void StartDrag()
        {
            _adapter.StartDrag(this);
        }
    }
}
