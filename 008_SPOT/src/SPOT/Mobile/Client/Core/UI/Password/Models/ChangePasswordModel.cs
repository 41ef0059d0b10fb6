/*
 * Input for a password change: a guid string, a password and its confirmation, each marked
 * required by attribute; ChangePasswordModelValidator checks that the two passwords match.
 */
using SPOT.Mobile.Client.Core.Common.Validation;

namespace SPOT.Mobile.Client.Core.UI.Password.Models
{
    public class ChangePasswordModel
    {
        [NotDefaultValueRequired(ErrorMessage = "Guid_Error_Required")]
        public string Guid { get; set; }

        [NotDefaultValueRequired(ErrorMessage = "Password_Error_Required")]
        public string Password { get; set; }

        [NotDefaultValueRequired(ErrorMessage = "ConfirmPassword_Error_Required")]
        public string ConfirmPassword { get; set; }
    }
}
