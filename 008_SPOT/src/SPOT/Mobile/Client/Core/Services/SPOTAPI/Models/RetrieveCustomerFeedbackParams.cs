/*
 * Paging request for feedback in one category. It gives a start number, a maximum count and a
 * direction as a string.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class RetrieveCustomerFeedbackParams
    {
        public string FeedbackCategory { get; set; }
        public int NextFeedbackNumber { get; set; }
        public int MaximumCount { get; set; }
        public string Direction { get; set; }
    }
}
