/*
 * Checks a state string against a shared list of allowed states and records an error when no entry
 * matches.
 */
using System;
using System.Linq;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Core.UI.Address.Validators
{
    public class StateNameValidator : ModelValidatorBase<string>
    {
        #region Public Properties

        /// <summary>
        /// Static, so one list serves every validator; if it is null or empty, any state passes.
        /// </summary>
        public static StateModel[] AllowedStates { get; set; }

        #endregion

        #region Public Methods

        public ModelValidationResult Validate(AppSettings settings, string state)
        {
            ValidateModel(state);

            // A state matches on either Key or Name, ignoring case, so "il" matches Key "IL" and
            // "illinois" matches Name "Illinois".
            if (!string.IsNullOrEmpty(state) &&
                AllowedStates != null && AllowedStates.Any() &&
                AllowedStates.FirstOrDefault(s => s.Key.Equals(state, StringComparison.OrdinalIgnoreCase) || s.Name.Equals(state, StringComparison.OrdinalIgnoreCase)) == null)
            {
                AddModelError("state", "State_Error_Invalid");
            }

            return new ModelValidationResult(settings, _results);
        }

        #endregion
    }
}
