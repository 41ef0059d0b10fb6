using System;
using System.ComponentModel.DataAnnotations;
using System.Reflection;

namespace SPOT.Mobile.Client.Core.Common.Validation
{
    /// <summary>
    /// A Data Annotations Attribute that can be used to apply EmailAddress validation to a Model
    /// It uses the <see cref="ValidateHelper.EmailAddress"/> method to validate the email address.
    /// </summary>
    /// <remarks>
    /// According to the documentation, the IsValid method should return true is the value is valid if null:
    ///     http://msdn.microsoft.com/en-us/library/dd901590(v=vs.95).aspx#Y514
    /// 
    /// To use this attribute on your model:
    /// 
    /// [EmailAddress(ErrorMessageResourceName = ValidationErrorMessageKeys.EmailAddressKey, ErrorMessageResourceType = typeof(ValidationErrorMessages))]
    /// 
    /// </remarks>
    [AttributeUsage(validOn: AttributeTargets.Field | AttributeTargets.Parameter | AttributeTargets.Property, AllowMultiple = false)]
    public sealed class EmailAddressAttribute : DataTypeAttribute
    {
        /// <summary>Default constructor</summary>
        public EmailAddressAttribute()
            : base(DataType.EmailAddress)
        {
            ErrorMessage = "{0} is invalid.";
        }

        /// <summary>
        /// Get the value is invalid result.
        /// </summary>
        /// <param name="validationContext">validation context.</param>
        /// <returns>value is invalid result.</returns>
        private ValidationResult GetValueIsInvalidResult(ValidationContext validationContext)
        {
            var message = this.ErrorMessage;
            if (!string.IsNullOrEmpty(this.ErrorMessageResourceName) && this.ErrorMessageResourceType != null)
            {
                var property = this.ErrorMessageResourceType.GetRuntimeProperty(this.ErrorMessageResourceName);
                if (property != null)
                {
                    message = property.GetValue(null, null) as string ?? message;
                }
            }

            return new ValidationResult(string.Format(message, (object)validationContext.DisplayName), new [] { validationContext.MemberName });
        }

        /// <summary>
        /// Is valid method.
        /// </summary>
        /// <param name="value">value.</param>
        /// <param name="validationContext">validation context.</param>
        /// <returns>validation result.</returns>
        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            if (value == null)
            {
                return ValidationResult.Success;
            }

            var valueAsString = value as string;
            if (valueAsString == null)
            {
                return GetValueIsInvalidResult(validationContext);
            }

            if (valueAsString == string.Empty)
            {
                return ValidationResult.Success;
            }

            if (!ValidateHelper.EmailAddress(valueAsString))
            {
                return GetValueIsInvalidResult(validationContext);
            }

            return ValidationResult.Success;
        }
    }
}
