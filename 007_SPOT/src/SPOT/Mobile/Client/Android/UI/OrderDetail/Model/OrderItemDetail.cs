/*
 * A named detail line under an order item, with its price text and descriptor type.
 */
using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Model
{
	public class OrderItemDetail : Object
	{
		public string Name { get; set; }
		public string Price { get; set; }

		public string DescriptorType { get; set; }
	}
}
