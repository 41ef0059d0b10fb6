/*
 * One payment on an order: applied amount, detail field, tender type token and status time, all as
 * strings.
 */
using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail.Model
{
	public class OrderPayment
	{
		public string AppliedAmount { get; set; }

		public string DetailField { get; set; }

		public string TenderTypeToken { get; set; }

		public string StatusDateTime { get; set; }
	}
}
