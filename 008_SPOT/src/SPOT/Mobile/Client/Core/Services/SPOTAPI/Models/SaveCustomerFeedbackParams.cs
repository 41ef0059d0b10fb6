/*
 * Feedback entry: source, category and specifier as strings, an integer rating with no range
 * enforced here, and comments.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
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
