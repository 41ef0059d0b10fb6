/*
 * Looks up the views of one locker bank row once, when the holder is created, so binding can reuse
 * them without searching again. Container is the row root itself; the adapter takes its background
 * and row clicks from it, and also wires clicks on DirectionBtn and ExpandedImg.
 */
using Android.Views;
using Android.Widget;
using Android.Support.V7.Widget;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder.Models
{
    internal class LockerStoreViewHolder : RecyclerView.ViewHolder
    {
        public View Container { get; set; }

        public TextView Name { get; set; }

        public TextView Address { get; set; }

        public TextView Lockers { get; set; }

        public TextView Status { get; set; }

        public TextView Direction { get; set; }

        public TextView Distance { get; set; }

        public TextView Description { get; set; }

        public ImageView LockerImg { get; set; }

        public ImageView StatusImg { get; set; }

        public ImageView DirectionImg { get; set; }

        public ImageView StoreImage { get; set; }

        public LinearLayout DirectionBtn { get; set; }

        public ImageView CheckedImg { get; set; }

        public ImageView ExpandedImg { get; set; }

        public LockerStoreViewHolder(View v) : base(v)
        {
            // The root view is used as the container, so a tap anywhere on the row counts as a row
            // click.
            Container = v;
            // These ids must exist in the inflated row layout; FindViewById returns null for a
            // missing id, and the error only shows up on first use.
            Name = v.FindViewById<TextView>(Resource.Id.tvName);
            Address = v.FindViewById<TextView>(Resource.Id.tvAddress);
            Lockers = v.FindViewById<TextView>(Resource.Id.tvLockers);
            Status = v.FindViewById<TextView>(Resource.Id.tvStatus);
            Direction = v.FindViewById<TextView>(Resource.Id.tvDirection);
            Distance = v.FindViewById<TextView>(Resource.Id.tv_distance);
            Description = v.FindViewById<TextView>(Resource.Id.tv_description);
            LockerImg = v.FindViewById<ImageView>(Resource.Id.ivLockers);
            StatusImg = v.FindViewById<ImageView>(Resource.Id.ivStatus);
            DirectionImg = v.FindViewById<ImageView>(Resource.Id.ivDirection);
            StoreImage = v.FindViewById<ImageView>(Resource.Id.ivStoreImage);
            DirectionBtn = v.FindViewById<LinearLayout>(Resource.Id.llDirectionBtn);
            CheckedImg = v.FindViewById<ImageView>(Resource.Id.ivImageChecked);
            ExpandedImg = v.FindViewById<ImageView>(Resource.Id.ivExpanded);
        }
    }
}
