using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Reflection;

using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Validation
{
    public class ModelValidationResult
    {
        private readonly List<ValidationResult> _results;

        /// <summary>
        /// Create a model validation result that has a valid state.
        /// </summary>
        /// <returns>A valid ModelValidationResult.</returns>
        public static ModelValidationResult CreateValidResult()
        {
            return new ModelValidationResult(null, new List<ValidationResult>());
        }

        /// <summary>
        /// Creates a new ModelValidationResult from a list of validation results
        /// </summary>
        /// <param name="validationResults">The export validation results.</param>
        /// <param name="settings">Application settings</param>
        public ModelValidationResult(AppSettings settings, List<ValidationResult> validationResults)
        {
            this._results = validationResults != null
                ? validationResults.Select(x => new ValidationResult(this.GenerateErrorMessage(settings, x.ErrorMessage), x.MemberNames)).ToList()
                : null;
        }
        
        /// <summary>
        /// Indicates whether the validation result is valid, i.e. had no errors.
        /// </summary>
        public bool IsValid
        {
            get { return !this._results.Any(); }
        }

        /// <summary>
        /// Retrieves all the validation results collected.
        /// </summary>
        public IEnumerable<ValidationResult> Results
        {
            get { return this._results; }
        }


        private string GenerateErrorMessage(AppSettings settings, string errorMessage)
        {
            var key = errorMessage;
            var parts = errorMessage.Split(new [] { "_Error_" }, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length == 2)
            {
                key = parts[0] + parts[1] + "Error";
            }
            var prop = settings.Views.General.ValidationErrors.GetType().GetProperty(key);
            if (prop != null)
            {
                errorMessage = (prop.GetValue(settings.Views.General.ValidationErrors, null) as StringProperty).Value;
            }

            return errorMessage;
        }
    }
}
