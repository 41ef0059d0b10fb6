/*
 * Validation attribute that rejects null, strings that are empty or whitespace only, and any
 * value-type value equal to its type's default. Everything else is accepted.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Reflection;

namespace SPOT.Mobile.Client.Core.Common.Validation
{
    public class NotDefaultValueRequiredAttribute : ValidationAttribute
    {
        public NotDefaultValueRequiredAttribute()
            : base("The {0} property is required.")
        {
            this.ErrorMessage = "The {0} property is required.";
        }

        /// <summary>
        /// Get the value is required result.
        /// </summary>
        /// <param name="validationContext">validation context.</param>
        /// <returns>value is required result.</returns>
        private ValidationResult GetValueIsRequiredResult(ValidationContext validationContext)
        {
            // The display name fills {0}, e.g. "The Amount property is required.". The member name
            // is attached so the error is tied to that member.
            return new ValidationResult(string.Format(this.ErrorMessage, validationContext.DisplayName), new [] { validationContext.MemberName });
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
                return this.GetValueIsRequiredResult(validationContext);
            }

            if (value is string && string.IsNullOrWhiteSpace(value as string))
            {
                return this.GetValueIsRequiredResult(validationContext);
            }

            var valueType = value.GetType();

            if (valueType.GetTypeInfo().IsValueType)
            {
                Type itemType = Nullable.GetUnderlyingType(valueType) ?? valueType;

                // For a value type, Activator.CreateInstance yields its default, e.g. 0 for int or
                // false for bool. Equals then reports such values as missing.
                if (value.Equals(Activator.CreateInstance(itemType)))
                {
                    return this.GetValueIsRequiredResult(validationContext);
                }
            }

            return ValidationResult.Success;
        }
    }
}
