/*
 * Checks a card model in two stages: the base class's ValidateModel call, then explicit checks on
 * card number and expiration that add errors through AddModelError, before the collected _results
 * are wrapped with the app settings.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;

namespace SPOT.Mobile.Client.Core.UI.CreditCard.Validators
{
    public class CreditCardModelValidator : ModelValidatorBase<CreditCardModel>
    {
        public ModelValidationResult Validate(AppSettings settings, CreditCardModel model)
        {
            // standard validation
            ValidateModel(model);

            // use custom model validation

            if (string.IsNullOrWhiteSpace(model.CardNumber))
            {
                // A blank or whitespace value gets only the required error, and the format check
                // runs only when text is present, so these checks never add both errors for one
                // field.
                AddModelError(nameof(model.CardNumber), "CardNumber_Error_Required");
            }
            else if (!ValidateHelper.CCNumber(model.CardNumber))
            {
                AddModelError(nameof(model.CardNumber), "CardNumber_Error_Invalid");
            }

            if (string.IsNullOrWhiteSpace(model.CardExpiration))
            {
                AddModelError(nameof(model.CardExpiration), "CardExpiration_Error_Required");
            }
            else if (!ValidateHelper.CCExpiration(model.CardExpiration))
            {
                AddModelError(nameof(model.CardExpiration), "CardExpiration_Error_Invalid");
            }

            return new ModelValidationResult(settings, _results);
        }
    }
}
