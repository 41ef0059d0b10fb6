using Newtonsoft.Json;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_ReferralTemplate
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("From Address")]
		public string FromAddress { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Subject")]
		public string Subject { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Body")]
		public string Body { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Filename")]
		public string Filename { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("From Name")]
		public string FromName { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("On Behalf Of Address")]
		public string OnBehalfOfAddress { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("On Behalf Of Name")]
		public string OnBehalfOfName { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("URL")]
		public string URL { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Coupon Description")]
		public string CouponDescription { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_SendMessageTemplate
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("From Address")]
		public string FromAddress { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Subject")]
		public string Subject { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Body")]
		public string Body { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Filename")]
		public string Filename { get; set; }
		
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("From Name")]
		public string FromName { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("On Behalf Of Address")]
		public string OnBehalfOfAddress { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("On Behalf Of Name")]
		public string OnBehalfOfName { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_SignupTemplate
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("From Address")]
		public string FromAddress { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Subject")]
		public string Subject { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Body")]
		public string Body { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Filename")]
		public string Filename { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("From Name")]
		public string FromName { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("On Behalf Of Address")]
		public string OnBehalfOfAddress { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("On Behalf Of Name")]
		public string OnBehalfOfName { get; set; }
	}
}
