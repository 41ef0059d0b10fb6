/*
 * Validates a profile model, gathering every failing check into the inherited _results list
 * without stopping early: base model checks, phone presence, a credit card requirement, the
 * primary address via the address validator, and the locker PIN.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using System.Linq;

namespace SPOT.Mobile.Client.Core.UI.Profile.Validators
{
    public class ProfileModelValidator : ModelValidatorBase<ProfileModel>
    {
        public ModelValidationResult Validate(AppSettings settings, ProfileModel model)
        {
            // Phones pass if any one has a non-empty Number; cards are required only when the
            // chosen service's settings flag is true, so null settings skips it, and a list of
            // only MarkDeleted cards counts as none.
            ValidateModel(model);

            // Check phones
            if (model.Phones == null || model.Phones.All(p => string.IsNullOrEmpty(p.Number)))
                AddModelError("Phones", "Phone_Error_Required");

            // Check credit cards
            if ((model.CleaningService == CleaningServiceType.Lockers && settings?.Views.Signup.LockerServiceRequireCreditCard == true)
                || (model.CleaningService == CleaningServiceType.PickupAndDelivery && settings?.Views.Signup.RouteServiceRequireCreditCard == true)
                || (model.CleaningService == CleaningServiceType.Stores && settings?.Views.Signup.StoreServiceRequireCreditCard == true))
            {
                // Credit cards can be null or empty (no credit card)
                if (model.CreditCards == null || !model.CreditCards.Any() || model.CreditCards.All(c => c.MarkDeleted))
                    AddModelError("CreditCards", "CreditCard_Error_Required");
            }

            if (model.PrimaryAddress == null)
            {
                AddModelError("PrimaryAddress", "PrimaryAddress_Error_Required");
            }
            else
            {
                var addressModelValidator = new AddressModelValidator();
                var addrValidationResult = addressModelValidator.Validate(settings, model.PrimaryAddress);

                // Address errors are rebuilt as ValidationResult objects with the same message and
                // member names and appended, so they join the profile's result.
                _results.AddRange(addrValidationResult.Results.Select(x => new System.ComponentModel.DataAnnotations.ValidationResult(x.ErrorMessage, x.MemberNames)));
            }

            if (model.CleaningService == CleaningServiceType.Lockers)
            {
                // A blank PIN gets the Required error and skips the format check, so at most one
                // PIN error is added.
                if (string.IsNullOrWhiteSpace(model.LockerPIN))
                    AddModelError("LockerPIN", "LockerPin_Error_Required");
                else if (!ValidateHelper.LockerPIN(model.LockerPIN))
                    AddModelError("LockerPIN", "LockerPin_Error_Invalid");
            }

            return new ModelValidationResult(settings, _results);
        }
    }
}
