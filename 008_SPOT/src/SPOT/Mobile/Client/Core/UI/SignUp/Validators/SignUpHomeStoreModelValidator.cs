using System;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Validators
{
    public class SignUpHomeStoreModelValidator : ModelValidatorBase<SignUpHomeStoreModel>
    {
        public ModelValidationResult Validate(AppSettings settings, SignUpHomeStoreModel model)
        {
            ValidateModel(model);

            if (model.StoreId.Equals(Guid.Empty))
            {
                AddModelError(nameof(model.StoreId), "HomeStore_Error_Required");
            }

            return new ModelValidationResult(settings, _results);
        }
    }
}
