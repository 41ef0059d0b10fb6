/*
 * Carries a gift card's SPOT API GetGiftCardInfo result as plain properties, marked
 * ISPOTAPIReturnObject, with no logic.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// SPOT API GetGiftCardInfo return object
	/// </summary>
	public class GiftCardInfoReturnObject : ISPOTAPIReturnObject
	{
		public string AccountInfo { get; set; }

		public string ActivationDateTime { get; set; }

		public bool Active { get; set; }

		/// <summary>
		/// The balance is kept as an unparsed string.
		/// </summary>
		public string Balance { get; set; }

		public string GiftCardBarcode { get; set; }

		public string GiftCardID { get; set; }

		public int TransactionID { get; set; }
	}
}
