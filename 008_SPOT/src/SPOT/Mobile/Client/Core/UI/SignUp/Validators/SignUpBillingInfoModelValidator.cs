using System.Linq;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Validators
{
    public class SignUpBillingInfoModelValidator : ModelValidatorBase<SignUpBillingInfoModel>
    {
        public ModelValidationResult Validate(AppSettings settings, SignUpBillingInfoModel model, CleaningServiceType cleaningServiceType, bool ignoreAddress = false)
        {
            ValidateModel(model);

            if (cleaningServiceType == CleaningServiceType.Lockers)
            {
                if (string.IsNullOrWhiteSpace(model.LockerPin))
                {
                    AddModelError(nameof(model.LockerPin), "LockerPin_Error_Required");
                }
                else if (!ValidateHelper.LockerPIN(model.LockerPin))
                {
                    AddModelError(nameof(model.LockerPin), "LockerPin_Error_Invalid");
                }
            }

            if (cleaningServiceType == CleaningServiceType.Stores && settings.Views.Signup.StoreServiceRequireCreditCard.Value ||
                cleaningServiceType == CleaningServiceType.PickupAndDelivery && settings.Views.Signup.RouteServiceRequireCreditCard.Value ||
                cleaningServiceType == CleaningServiceType.Lockers && settings.Views.Signup.LockerServiceRequireCreditCard.Value)
            {
                if (!string.IsNullOrWhiteSpace(model.CardNumber) && !ValidateHelper.CCNumber(model.CardNumber))
                {
                    AddModelError(nameof(model.CardNumber), "CardNumber_Error_Invalid");
                }

                if (!string.IsNullOrWhiteSpace(model.CardExpiration) && !ValidateHelper.CCExpiration(model.CardExpiration))
                {
                    AddModelError(nameof(model.CardExpiration), "CardExpiration_Error_Invalid");
                }

                if (string.IsNullOrWhiteSpace(model.CardNumber))
                {
                    AddModelError(nameof(model.CardNumber), "CardNumber_Error_Required");
                }

                if (string.IsNullOrWhiteSpace(model.CardExpiration))
                {
                    AddModelError(nameof(model.CardExpiration), "CardExpiration_Error_Required");
                }
            }

            if (!ignoreAddress)
            {
                if (model.PrimaryAddress == null)
                {
                    if (cleaningServiceType == CleaningServiceType.PickupAndDelivery)
                    {
                        AddModelError(nameof(model.PrimaryAddress), "DeliveryAddress_Error_Required");
                    }
                    else
                    {
                        AddModelError(nameof(model.PrimaryAddress), "PrimaryAddress_Error_Required");
                    }
                }
                else
                {
                    _results.AddRange(new AddressModelValidator().Validate(settings, model.PrimaryAddress).Results
                                                                 .Select(x => new System.ComponentModel.DataAnnotations.ValidationResult(x.ErrorMessage, x.MemberNames)));
                }
            }

            return new ModelValidationResult(settings, _results);
        }
    }
}
