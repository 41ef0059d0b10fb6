using System.Linq;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Validators
{
    public class SignUpUserInfoModelValidator : ModelValidatorBase<SignUpUserInfoModel>
    {
        public ModelValidationResult Validate(AppSettings settings, SignUpUserInfoModel model)
        {
            ValidateModel(model);

            if (model.Phones == null || model.Phones.All(p => string.IsNullOrEmpty(p.Number)))
            {
                AddModelError(nameof(model.Phones), "Phone_Error_Required");
            }
            else
            {
                foreach (var p in model.Phones)
                {
                    if (!PhoneValidation.DoesPhoneMatchAvailableMask(settings, p))
                    {
                        AddModelError(nameof(model.Phones), "Phone_Error_Invalid");
                        break;
                    }
                }
            }

            if (settings.Views.Signup.ConfirmPasswordRequired.Value)
            {
                if (string.IsNullOrEmpty(model.ConfirmPassword))
                {
                    AddModelError(nameof(model.Phones), "ConfirmPassword_Error_Required");
                }
                else if (!string.IsNullOrEmpty(model.Password) && string.Compare(model.Password, model.ConfirmPassword) != 0)
                {
                    AddModelError(nameof(model.Phones), "ConfirmPassword_Error_Invalid");
                }
            }

            return new ModelValidationResult(settings, _results);
        }
    }
}
