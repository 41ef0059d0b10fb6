namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// Arguments to the IssueAward SPOT API command
	/// </summary>
	public class IssueAwardArgs
	{
		/// <summary>
		/// The SPOT API IssueAward service params ID property
		/// </summary>
		public string ID { get; set; }
	}
}
