/*
 * Feeds a ListView with grouped route pickup rows by flattening a list of ListRowContainer groups
 * into one sequence in which each group's header is followed by its own items. Groups that are
 * empty or marked HideSection are left out. The flat list is built in the constructor and rebuilt
 * from the same caller-owned group list on every NotifyDataSetChanged, so changes to that list
 * show only after that call. GetView uses each entry's isHeader flag to choose between a header
 * layout and a child row. Child rows keep a ViewHolder in their Tag, so a recycled row skips the
 * view lookups and the fixed styling.
 */
using System;
using System.Collections.Generic;
using Android.Graphics;
using Android.Runtime;
using Android.Widget;
using Android.Views;
using Android.Content;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Route.Model;
using SPOT.Mobile.Client.AppFramework;
using Square.TimesSquare;

namespace SPOT.Mobile.Client.Android.UI.Route.Adapter
{
    public class RouteAdapter : BaseAdapter
    {
		private readonly Context _context;
        private static AppSettings Settings
        {
            get { return AndroidApp.Settings; }
        }

        /// <summary>
        /// Group list supplied by the caller and kept by reference; RecollectItems reads it again
        /// on each rebuild.
        /// </summary>
        private List<ListRowContainer> _routeVisits;
        /// <summary>
        /// Flat view of the groups: every header entry is directly followed by its ListRowItem
        /// entries, so a child's group is the nearest header above it. Every position-based member
        /// of the adapter indexes this list.
        /// </summary>
        private List<IListRowItem> _ListItems;

		Bitmap _uncheckedIcon;
		Bitmap _checkedIcon;

		public RouteAdapter (Context context, List<ListRowContainer> routeVisits)
		{
            _context = context;
            _routeVisits = routeVisits;
			// Both icons are tinted with the primary color once here, and the same bitmaps are
			// shared by every row.
			_uncheckedIcon = Settings.Views.RoutePickup.TableEntryUncheckedIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color ());
			_checkedIcon = Settings.Views.RoutePickup.TableEntryCheckedIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color ());
			InitializeList();
		}

        /// <summary>
        /// Used by the Xamarin runtime to wrap an existing Java peer; no fields are set on this
        /// path.
        /// </summary>
        public RouteAdapter(IntPtr javaReference, JniHandleOwnership transfer)
            : base(javaReference, transfer)
        {
        }

        private void InitializeList()
        {
            _ListItems = new List<IListRowItem>();
            RecollectItems();
        }

        private void RecollectItems()
        {
            // Clearing first keeps a rebuild from duplicating rows. Example: group A with 2 items
            // and group B with 0 items give three entries: A, A's first item and A's second item;
            // B is skipped.
            _ListItems.Clear();
            foreach (ListRowContainer container in _routeVisits)
            {
                if (container.Items.Count != 0 && !container.HideSection)
                {
                    _ListItems.Add(container);
                    foreach (ListRowItem item in container.Items)
                    {
                        _ListItems.Add(item);
                    }
                }
            }
        }

        public override Java.Lang.Object GetItem(int position)
        {
            return _ListItems[position];
        }

        public ListRowContainer GetParentGroupItem(int position)
        {
            // Walks backwards to the nearest header. The start is clamped to the last index, so a
            // position past the end resolves to the final group; an empty list or a negative
            // position gives null.
            for (int i = Math.Min(position, _ListItems.Count - 1); i >= 0; i--)
            {
                if (_ListItems[i].isHeader) return _ListItems[i] as ListRowContainer;
            }
            return null;
        }

        public override long GetItemId(int position)
        {
            return _ListItems[position].ID;
        }

        public override void NotifyDataSetChanged()
        {
            // Rebuilding before the base call lets the ListView re-query Count and GetView against
            // the refreshed flat list.
            RecollectItems();
            base.NotifyDataSetChanged();
        }

        public override global::Android.Views.View GetView(int position, global::Android.Views.View convertView, global::Android.Views.ViewGroup parent)
        {
            if (_ListItems[position].isHeader)
            {
                return GetGroupView(_ListItems[position].ID, convertView, parent);
            }
            else
            {
                // Scans back to the enclosing header and passes its ID on. RecollectItems always
                // places a header before its items, so the scan finds one; the 0 default is kept
                // only if none is found.
                int id = 0;
                for (int i = position; i >= 0; i--)
                {
                    if (_ListItems[i].isHeader)
                    {
                        id = (_ListItems[i] as ListRowContainer).ID;
                        break;
                    }
                }
                return GetChildView(position, id, convertView, parent);
            }
        }

        private string GetGroupName(int groupPosition)
        {
            // The argument indexes the caller's group list, not the flat list. GetView passes the
            // header's ID here, so the name comes from the group at that index.
            var container = _routeVisits[groupPosition];
            return container.RoutePickupGroupName;
        }

        public global::Android.Views.View GetGroupView(
            int groupPosition,
            global::Android.Views.View convertView,
            global::Android.Views.ViewGroup parent)
        {
            // A new header view is inflated on every call and convertView is not reused, so header
            // views never carry a ViewHolder tag.
            convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.route_pickup_list_row_group, parent, false);

            convertView.SetBackgroundColor(Settings.Views.General.TableAppearance.TableHeaderBackgroundColor.Color());
            var txtGroupTitle = ((TextView)convertView.FindViewById (Resource.Id.routePickupGroupingRowTitle));
            ResourceHelpers.SetFrameworkLabelAttributes(txtGroupTitle, GetGroupName (groupPosition), Settings.Views.General.TableAppearance.TableHeaderFontBold, Settings.Views.General.PrimaryColor);
            convertView.Focusable = true;
            return convertView;
        }

		protected ViewHolder CreateViewHolder(View view)
		{
			return new ViewHolder(view);
		}

        public global::Android.Views.View GetChildView(
            int position, 
            int groupPosition, 
            global::Android.Views.View convertView, 
            global::Android.Views.ViewGroup parent)
        {
			// Only a view tagged with a ViewHolder is reused. A recycled header view has no such
			// tag, so it falls through to the branch that inflates a fresh row.
			ViewHolder holder;
			//check to see if we can reuse the convertView
			if (convertView != null && convertView.Tag != null && convertView.Tag is ViewHolder)
				holder = (ViewHolder) convertView.Tag;
			else //create a new view.
			{
				convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.route_pickup_list_row, parent, false);
				holder = CreateViewHolder (convertView);
				//associate the holder with the view for later lookup
				convertView.Tag = holder;
			}
			//set the basic attributes that define this list item
			holder.ChildPosition = position;
			// GroupPosition receives the header's ID from GetView, not an index.
			holder.GroupPosition = groupPosition;
			convertView = SetupChildView(position, groupPosition, convertView, parent, holder);
			return convertView;
        }

		public View SetupChildView(
			int childPosition, 
			int groupPosition, 
			View contentView, 
			ViewGroup parent, 
			ViewHolder holder)
		{
            // childPosition is a flat-list index, so this cast holds only for non-header
            // positions, which GetView ensures.
            var entry = (ListRowItem)_ListItems[childPosition];

            holder.RoutePickupDate.Text = entry.Date;
            holder.RoutePickupTimeVisit.Text = entry.TimeVisit;
            holder.RoutePickupTimeRange.Text = entry.TimeRange;
			holder.SelectedIcon.SetImageBitmap (entry.Selected ? _checkedIcon : _uncheckedIcon);
			// Parity comes from the flat index, which counts headers too. Flat index 3 passes true
			// and 4 passes false, whichever group they belong to, so the striping can shift from
			// one group to the next.
			var background = ResourceHelpers.GetTableEntryBackground(childPosition % 2 != 0,
				Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1,
				Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
				Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1,
				Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);
			contentView.Background = background;

            // Alpha 0 hides the en-route icon but keeps its layout space, unlike the Gone used for
            // the comment line below.
            holder.EnRouteIcon.Alpha = entry.EnRoute ? (float)1.0 : (float)0.0;

            // Suspended replaces every other note. Otherwise a scheduling note comes first,
            // followed by at most one charge, and a positive ServiceFee wins over a rush
            // surcharge. Example: Scheduled 2 and ServiceFee 5 give "Regularly Scheduled, " plus
            // the expedite caption and ": $5.00".
            string strComment = string.Empty;
            if (entry.Suspended)
            {
                strComment = "Service Suspended";
            }
            else
            {
                if (entry.Scheduled == 1)
                {
                    strComment = "Already Scheduled";
                }
                else if (entry.Scheduled == 2)
                {
                    strComment = "Regularly Scheduled";
                }
                if (entry.ServiceFee > 0)
                {
                    if (strComment.Length > 0) strComment += ", ";
                    strComment = strComment +
                        Settings.Views.RoutePickup.TableEntrySubtitleExpediteFee.Value + ": " + entry.ServiceFee.ToString("$0.00");
                }
                else if (entry.IsRush && entry.RushSurcharge > 0)
                {
                    if (strComment.Length > 0) strComment += ", ";
                    strComment = strComment +
                        entry.RushCaption + ": " + entry.RushSurcharge.ToString("$0.00");
                }
            }
            holder.RoutePickupComments.Text = strComment;

            // An empty note collapses the comment line, so the row shrinks instead of leaving a
            // blank gap.
            if (strComment.Length > 0)
            {
                holder.RoutePickupComments.Alpha = (float)1.0;
                holder.RoutePickupComments.Visibility = ViewStates.Visible;
            }
            else
            {
                holder.RoutePickupComments.Alpha = (float)0.0;
                holder.RoutePickupComments.Visibility = ViewStates.Gone;
            }

            // True only for the last flat entry, which hides its divider; every other row shows
            // one.
            bool showDividers = _ListItems.Count - 1 == childPosition;

            holder.Divider.Visibility = showDividers ? ViewStates.Gone : ViewStates.Visible;

            return contentView;
		}

        public override bool HasStableIds
        {
            get
            {
                // False tells the ListView not to rely on GetItemId to track rows across data
                // changes.
                return false;
            }
        }

        public override int Count
        {
            get
            {
                return _ListItems.Count;
            }
        }

		/// <summary>
		/// Caches a row's child views and applies the fixed fonts, colors and icon tints once, when
		/// the row is inflated; SetupChildView then sets only the per-row values. It derives from
		/// Java.Lang.Object so it can be stored in View.Tag.
		/// </summary>
		public class ViewHolder : Java.Lang.Object
		{
			private static AppSettings Settings
			{
				get { return AndroidApp.Settings; }
			}

			public TextView RoutePickupDate { get; set; }
            public TextView RoutePickupTimeVisit { get; set; }
			public TextView RoutePickupTimeRange { get; set; }
			public ImageView SelectedIcon {get;set;}
			public ImageView CalendarIcon {get;set;}
			public ImageView ClockIcon {get;set;}
            public ImageView EnRouteIcon { get; set; }
            public TextView RoutePickupComments { get; set; }
            public View Divider { get; set; }

			/// <summary>
			/// Both values are overwritten on every bind in GetChildView, with the flat index and
			/// the header ID.
			/// </summary>
			public int ChildPosition { get; set;}
			public int GroupPosition { get; set;}

			public ViewHolder (View view)
			{
				RoutePickupDate = view.FindViewById<TextView> (Resource.Id.routePickupRowvalue);
                RoutePickupTimeVisit = view.FindViewById<TextView> (Resource.Id.routePickupVisitText);
                RoutePickupTimeRange = view.FindViewById<TextView>(Resource.Id.routePickupTimeRangeText);
				SelectedIcon = view.FindViewById<ImageView> (Resource.Id.routePickupSelectedIcon);
				CalendarIcon = view.FindViewById<ImageView> (Resource.Id.routePickupDateIcon);
				ClockIcon = view.FindViewById<ImageView> (Resource.Id.routePickupTimeIcon);
                EnRouteIcon = view.FindViewById<ImageView>(Resource.Id.routePickupEnRouteIcon);
                RoutePickupComments = view.FindViewById<TextView>(Resource.Id.routePickupRowComments);
                Divider = view.FindViewById<View>(Resource.Id.titleDivider);

				ResourceHelpers.SetFrameworkLabelAttributes(RoutePickupDate, string.Empty, 
					Settings.Views.General.TableAppearance.TableEntryTextFontSemibold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(RoutePickupTimeVisit, string.Empty, Settings.Views.General.TableAppearance.TableEntryTextFontSemibold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
				ResourceHelpers.SetFrameworkLabelAttributes(RoutePickupTimeRange, string.Empty, 
					Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                ResourceHelpers.SetFrameworkLabelAttributes(RoutePickupComments, string.Empty,
                    Settings.Views.General.TableAppearance.TableSubTextFontBold, Settings.Views.General.TableAppearance.TableEntryTextColor2);

                ResourceHelpers.SetFrameworkImage(CalendarIcon, Settings.Views.RoutePickup.TableEntryDateIcon,
					Settings.Views.General.PrimaryColor);
				ResourceHelpers.SetFrameworkImage(ClockIcon, Settings.Views.RoutePickup.TableEntryTimeIcon, 
					Settings.Views.General.PrimaryColor);
                ResourceHelpers.SetFrameworkImage(EnRouteIcon, Settings.Views.RoutePickup.TableEntryEnRouteIcon,
                    Settings.Views.General.PrimaryColor);
            }
		}
	}
}
