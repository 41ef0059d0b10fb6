using System;
using System.ComponentModel.DataAnnotations;

namespace SPOT.Mobile.Client.Core.Common.Validation
{
    /// <summary>
    /// Base of the attributes that check one password rule of <see cref="ValidateHelper"/>.
    /// A null or empty value is valid; NotDefaultValueRequired checks presence.
    /// </summary>
    [AttributeUsage(validOn: AttributeTargets.Field | AttributeTargets.Parameter | AttributeTargets.Property, AllowMultiple = false)]
    public abstract class PasswordRuleAttribute : ValidationAttribute
    {
        private readonly Func<string, bool> _rule;

        protected PasswordRuleAttribute(Func<string, bool> rule)
        {
            _rule = rule;
            ErrorMessage = "{0} is invalid.";
        }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            var valueAsString = value as string;
            if (string.IsNullOrEmpty(valueAsString) || _rule(valueAsString))
            {
                return ValidationResult.Success;
            }

            return new ValidationResult(string.Format(this.ErrorMessage, validationContext.DisplayName), new [] { validationContext.MemberName });
        }
    }

    public sealed class PasswordWithRequiredLengthAttribute : PasswordRuleAttribute
    {
        public PasswordWithRequiredLengthAttribute() : base(ValidateHelper.PasswordWithRequiredLength) { }
    }

    public sealed class PasswordWithUppercaseLetterAttribute : PasswordRuleAttribute
    {
        public PasswordWithUppercaseLetterAttribute() : base(ValidateHelper.PasswordWithUppercaseLetter) { }
    }

    public sealed class PasswordWithLowercaseLetterAttribute : PasswordRuleAttribute
    {
        public PasswordWithLowercaseLetterAttribute() : base(ValidateHelper.PasswordWithLowercaseLetter) { }
    }

    public sealed class PasswordWithNumericDigitAttribute : PasswordRuleAttribute
    {
        public PasswordWithNumericDigitAttribute() : base(ValidateHelper.PasswordWithNumericDigit) { }
    }
}
