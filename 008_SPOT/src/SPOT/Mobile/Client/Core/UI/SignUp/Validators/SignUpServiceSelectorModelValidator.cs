using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Validators
{
    public class SignUpServiceSelectorModelValidator : ModelValidatorBase<SignUpServiceSelectorModel>
    {
        public ModelValidationResult Validate(AppSettings settings, SignUpServiceSelectorModel model)
        {
            ValidateModel(model);

            if (model.CleaningServiceType == 0)
            {
                AddModelError(nameof(model.CleaningServiceType), "CleaningServiceType_Error_Required");
            }

            return new ModelValidationResult(settings, _results);
        }
    }
}
