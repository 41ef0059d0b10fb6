/*
 * Validates a RememberPasswordModel with only the base ValidateModel call; no custom rules are
 * added, and the gathered _results are returned with the app settings.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Password.Models;

namespace SPOT.Mobile.Client.Core.UI.Password.Validators
{
    public class RememberPasswordModelValidator : ModelValidatorBase<RememberPasswordModel>
    {
        public ModelValidationResult Validate(AppSettings settings, RememberPasswordModel model)
        {
            // standard validation
            ValidateModel(model);

            return new ModelValidationResult(settings, _results);
        }
    }
}
