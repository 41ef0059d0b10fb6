/*
 * Mobile login code check by phone number. The reply holds success, a message, a customer summary
 * and an AuthorizationToken field, which pairs with the request's GenerateAuthorizationToken flag.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class ValidateMobileLoginCodeParams
    {
        public string PhoneNumber { get; set; }
        public string MobileLoginCode { get; set; }
        public bool GenerateAuthorizationToken { get; set; }
    }

    public class ValidateMobileLoginCodeReturnObject
    {
        public bool Success { get; set; }
        public string Message { get; set; }
        public CustomerLookupSummary CustomerInfo { get; set; }
        public string AuthorizationToken { get; set; }
    }
}
