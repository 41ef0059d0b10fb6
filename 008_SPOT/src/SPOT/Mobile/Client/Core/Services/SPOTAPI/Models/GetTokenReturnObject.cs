/*
 * Plain data holder for the SPOT API GetToken result; it is marked as an ISPOTAPIReturnObject and
 * has no logic.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// SPOT API GetToken return object
	/// </summary>
	public class GetTokenReturnObject : ISPOTAPIReturnObject
	{
		public string SessionID { get; set; }
		public string CustomerID { get; set; }
		public string CustomerName { get; set; }
		public string CustomerStoreName { get; set; }
		/// <summary>
		/// The store and customer IDs are strings here, not Guids.
		/// </summary>
		public string CustomerStoreID { get; set; }
		public bool IsAr { get; set; }
		public bool IsRoute { get; set; }
		public string PasswordComment { get; set; }
		public string UserAgent { get; set; }
	}
}
