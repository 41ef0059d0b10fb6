using System;
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Profile.Models;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Models
{
    public class SignUpUserInfoModel
    {
        [NotDefaultValueRequired(ErrorMessage = "FirstName_Error_Required")]
        public string FirstName { get; set; }

        [NotDefaultValueRequired(ErrorMessage = "LastName_Error_Required")]
        public string LastName { get; set; }

        public DateTime? Birthdate { get; set; }

        [NotDefaultValueRequired(ErrorMessage = "Email_Error_Required")]
        [EmailAddress(ErrorMessage = "Email_Error_Invalid")]
        public string Email { get; set; }
        
        [NotDefaultValueRequired(ErrorMessage = "Password_Error_Required")]
        [PasswordWithRequiredLength(ErrorMessage = "Password_Error_Length")]
        [PasswordWithUppercaseLetter(ErrorMessage = "Password_Error_Uppercase")]
        [PasswordWithLowercaseLetter(ErrorMessage = "Password_Error_Lowercase")]
        [PasswordWithNumericDigit(ErrorMessage = "Password_Error_Numeric")]
        public string Password { get; set; }

        public string ConfirmPassword { get; set; }

        public string ReferralCode { get; set; }

        public string PromoCode { get; set; }

        public List<PhoneModel> Phones { get; set; } = new List<PhoneModel>();
    }
}
