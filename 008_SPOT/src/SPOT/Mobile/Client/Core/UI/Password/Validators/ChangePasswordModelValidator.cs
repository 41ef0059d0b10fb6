/*
 * Runs the base ValidateModel, then adds a ConfirmPassword error when the two password strings
 * differ.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Password.Models;

namespace SPOT.Mobile.Client.Core.UI.Password.Validators
{
    public class ChangePasswordModelValidator : ModelValidatorBase<ChangePasswordModel>
    {
        public ModelValidationResult Validate(AppSettings settings, ChangePasswordModel model)
        {
            // standard validation
            ValidateModel(model);

            // use custom model validation

            // ConfirmPassword - it must be equal to Password
            if (string.CompareOrdinal(model.Password, model.ConfirmPassword) != 0)
            {
                // CompareOrdinal compares character by character and is case-sensitive, so "abc"
                // and "ABC" mismatch; two nulls count as equal, while null against an empty string
                // counts as different.
                AddModelError(nameof(model.ConfirmPassword), "ConfirmPassword_Error_Invalid");
            }
            return new ModelValidationResult(settings, _results);
        }
    }
}
