/*
 * Checks that an address model has the required fields and, for the USA locality, that its state
 * is one of the allowed states. Errors are added through the base class and returned together with
 * the settings.
 */
using System.Linq;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Models;

namespace SPOT.Mobile.Client.Core.UI.Address.Validators
{
    public class AddressModelValidator : ModelValidatorBase<AddressModel>
    {
        #region Public Methods

        public ModelValidationResult Validate(AppSettings settings, AddressModel model)
        {
            ValidateModel(model);

            if (string.IsNullOrEmpty(model.Address1))
            {
                AddModelError("Address1", "Address1_Error_Required");
            }

            // City is not required when the locality short name is "NZ"; every other locality
            // requires it.
            if (settings.System.Locality.LocalityNameShort.Value != "NZ" && string.IsNullOrEmpty(model.City))
            {
                AddModelError("City", "City_Error_Required");
            }

            if (string.IsNullOrEmpty(model.State))
            {
                AddModelError("State", "State_Error_Required");
            }

            if (string.IsNullOrEmpty(model.Zip))
            {
                AddModelError("Zip", "Zip_Error_Required");
            }

            // The state list check runs only for "USA" with validations enabled. It also needs a
            // non-empty State, so a missing state gives the Required error alone and never the
            // Invalid error as well.
            if (!settings.System.Locality.DisableAllValidations.Value && settings.System.Locality.LocalityNameShort.Value == "USA"
                    && !string.IsNullOrEmpty(model.State) && !new StateNameValidator().Validate(settings, model.State).IsValid)
            {
                AddModelError("State", "State_Error_Invalid");
            }

            return new ModelValidationResult(settings, _results);
        }

        #endregion
    }
}
