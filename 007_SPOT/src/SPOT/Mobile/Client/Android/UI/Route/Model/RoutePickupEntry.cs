/*
 * Holds one pickup slot's date text, time range text and selected flag, all set through the
 * constructor.
 */
using Android.Content;
using Android.Widget;
using Android.Views;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.Route.Model
{
	public class RoutePickupEntry
	{
		public string Date { get; set; }
		public string TimeRange { get; set; }
		public bool Selected { get; set; }
		public RoutePickupEntry (string date, string timeRange, bool selected)
		{
			this.Date = date;
			this.TimeRange = timeRange;
			this.Selected = selected;
		}
	}
}
