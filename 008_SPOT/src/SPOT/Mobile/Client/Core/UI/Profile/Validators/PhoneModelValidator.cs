/*
 * Validates a phone model in two steps, ValidateModel first and then a mask check against the
 * settings, which records Phone_Error_Invalid on Number; both feed the inherited _results list
 * wrapped in the returned result.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Profile.Models;

namespace SPOT.Mobile.Client.Core.UI.Profile.Validators
{
    public class PhoneModelValidator : ModelValidatorBase<PhoneModel>
    {
        public ModelValidationResult Validate(AppSettings settings, PhoneModel model)
        {
            ValidateModel(model);

            // Check on mask
            if (!PhoneValidation.DoesPhoneMatchAvailableMask(settings, model)) 
                AddModelError("Number", "Phone_Error_Invalid");

            return new ModelValidationResult(settings, _results);
        }
    }
}
