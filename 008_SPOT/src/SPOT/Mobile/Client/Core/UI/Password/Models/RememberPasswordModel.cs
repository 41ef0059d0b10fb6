/*
 * Request for a password reset: a required address in email format, plus IP address and reset
 * finish URL fields with no attribute checks.
 */
using SPOT.Mobile.Client.Core.Common.Validation;

namespace SPOT.Mobile.Client.Core.UI.Password.Models
{
    public class RememberPasswordModel
    {
        [NotDefaultValueRequired(ErrorMessage = "Email_Error_Required")]
        [EmailAddress(ErrorMessage = "Email_Error_Invalid")]
        public string EmailAddress { get; set; }

        public string IPAddress { get; set; }

        public string ResetFinishURL { get; set; }
    }
}
