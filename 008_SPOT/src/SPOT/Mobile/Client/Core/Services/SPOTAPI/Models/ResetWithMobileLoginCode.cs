/*
 * Request and reply for resetting a login with a mobile login code. The request holds phone, code,
 * email and new password; the reply holds success, a message and a customer summary.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class ResetWithMobileLoginCodeParams
    {
        public string PhoneNumber { get; set; }
        public string MobileLoginCode { get; set; }
        public string EmailAddress { get; set; }
        public string Password { get; set; }
    }

    public class ResetWithMobileLoginCodeReturnObject
    {
        public bool Success { get; set; }
        public string Message { get; set; }
        public CustomerLookupSummary CustomerInfo { get; set; }
    }
}
