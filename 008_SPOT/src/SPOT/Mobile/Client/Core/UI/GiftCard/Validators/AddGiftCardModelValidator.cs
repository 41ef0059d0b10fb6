/*
 * Validates an AddGiftCardModel with the base ValidateModel call alone, adding no custom checks,
 * then wraps the collected _results with the settings.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;

namespace SPOT.Mobile.Client.Core.UI.GiftCard.Validators
{
    public class AddGiftCardModelValidator : ModelValidatorBase<AddGiftCardModel>
    {
        public ModelValidationResult Validate(AppSettings settings, AddGiftCardModel model)
        {
            // standard validation
            ValidateModel(model);

            return new ModelValidationResult(settings, _results);
        }
    }
}
