using SPOT.Mobile.Client.Core.Services.PELTATRA;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class SaveCustomerFeedbackParams
	{
		public string Source { get; set; }
		public string FeedbackCategory { get; set; }
		public string FeedbackSpecifier { get; set; }
		public int Rating { get; set; }
		public string Comments { get; set; }
    }
}
