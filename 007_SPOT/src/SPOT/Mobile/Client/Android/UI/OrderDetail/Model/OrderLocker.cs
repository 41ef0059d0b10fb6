/*
 * An order's locker bank, number, PIN and PIN type, all held as strings.
 */
using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Model
{
	public class OrderLocker
	{
		public string LockerPINType { get; set; }

		public string LockerBank { get; set; }

		public string LockerNumber { get; set; }

		public string LockerPIN { get; set; }
	}
}
