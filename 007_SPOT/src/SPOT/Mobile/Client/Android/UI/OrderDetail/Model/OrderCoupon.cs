/*
 * A coupon's name and amount on an order, both kept as text.
 */
using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Model
{
	public class OrderCoupon
	{
		public string Amount { get; set; }

		public string Name { get; set; }
	}
}
