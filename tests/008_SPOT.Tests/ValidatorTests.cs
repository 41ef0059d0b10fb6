using System;
using System.Collections.Generic;
using System.Linq;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Validators;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using SPOT.Mobile.Client.Core.UI.GiftCard.Validators;
using SPOT.Mobile.Client.Core.UI.Password.Models;
using SPOT.Mobile.Client.Core.UI.Password.Validators;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Validators;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Validators;
using Xunit;

namespace SPOT.Mobile.Client.Core.Tests
{
    [Collection(AppCollection.Name)]
    public class ValidatorTests
    {
        private readonly AppFixture _f;

        public ValidatorTests(AppFixture fixture)
        {
            _f = fixture;
        }

        private dynamic Messages => _f.Settings.Views.General.ValidationErrors;

        private static string[] Errors(ModelValidationResult result) => result.Results.Select(r => r.ErrorMessage).ToArray();

        private static AddressModel Address() => new AddressModel { Address1 = "1 Main St", City = "Springfield", State = "IL", Zip = "62701" };

        [Fact]
        public void Address_needs_its_lines_and_a_known_state()
        {
            var validator = new AddressModelValidator();
            Assert.True(validator.Validate(_f.Settings, Address()).IsValid);

            var errors = Errors(validator.Validate(_f.Settings, new AddressModel()));
            Assert.Equal(new string[] { Messages.Address1RequiredError.Value, Messages.CityRequiredError.Value, Messages.StateRequiredError.Value, Messages.ZipRequiredError.Value }, errors);

            // the default locality is USA: a state must be one of the API's states once they are known
            try
            {
                StateNameValidator.AllowedStates = new[] { new StateModel { Key = "IL", Name = "Illinois" } };
                Assert.True(validator.Validate(_f.Settings, Address()).IsValid);
                var address = Address();
                address.State = "Narnia";
                Assert.Equal(new string[] { Messages.StateInvalidError.Value }, Errors(validator.Validate(_f.Settings, address)));
            }
            finally
            {
                StateNameValidator.AllowedStates = null;
            }
        }

        [Fact]
        public void Credit_card_needs_a_luhn_number_and_a_future_expiry()
        {
            var validator = new CreditCardModelValidator();
            var future = DateTime.Now.AddYears(2).ToString("MM/yy");
            Assert.True(validator.Validate(_f.Settings, new CreditCardModel { CardNumber = "4111111111111111", CardExpiration = future }).IsValid);

            Assert.Equal(new string[] { Messages.CardNumberRequiredError.Value, Messages.CardExpirationRequiredError.Value },
                Errors(validator.Validate(_f.Settings, new CreditCardModel())));
            Assert.Equal(new string[] { Messages.CardNumberInvalidError.Value, Messages.CardExpirationInvalidError.Value },
                Errors(validator.Validate(_f.Settings, new CreditCardModel { CardNumber = "4111111111111112", CardExpiration = "01/20" })));
            Assert.False(ValidateHelper.CCExpiration("1/2030"));
            // Valid through the last day of its expiry month.
            Assert.True(ValidateHelper.CCExpiration(DateTime.Now.ToString("MM/yy")));
            Assert.False(ValidateHelper.CCExpiration(DateTime.Now.AddMonths(-1).ToString("MM/yy")));
            Assert.Equal("VISA", ValidateHelper.CCType("4111111111111111"));
        }

        [Fact]
        public void Gift_card_number_is_6_to_30_digits()
        {
            var validator = new AddGiftCardModelValidator();
            Assert.True(validator.Validate(_f.Settings, new AddGiftCardModel("123456")).IsValid);
            Assert.Equal(new string[] { Messages.GiftCardNumberLengthError.Value }, Errors(validator.Validate(_f.Settings, new AddGiftCardModel("12345"))));
            Assert.Equal(new string[] { Messages.GiftCardNumberInvalidError.Value }, Errors(validator.Validate(_f.Settings, new AddGiftCardModel("12345a"))));
        }

        [Fact]
        public void Password_rules_report_each_failure()
        {
            var validator = new SignUpUserInfoModelValidator();
            SignUpUserInfoModel User(string password) => new SignUpUserInfoModel
            {
                FirstName = "Ann", LastName = "Lee", Email = "ann@example.com", Password = password, ConfirmPassword = password,
                Phones = new List<PhoneModel> { new PhoneModel { Number = "5551234567", PhoneType = "Mobile" } }
            };

            Assert.True(validator.Validate(_f.Settings, User("Secret12")).IsValid);
            Assert.Equal(new string[] { Messages.PasswordLengthError.Value }, Errors(validator.Validate(_f.Settings, User("Ab1"))));
            Assert.Equal(new string[] { Messages.PasswordUppercaseError.Value }, Errors(validator.Validate(_f.Settings, User("secret12"))));
            Assert.Equal(new string[] { Messages.PasswordLowercaseError.Value }, Errors(validator.Validate(_f.Settings, User("SECRET12"))));
            Assert.Equal(new string[] { Messages.PasswordNumericError.Value }, Errors(validator.Validate(_f.Settings, User("Secretxx"))));
            Assert.Equal(new string[] { Messages.PasswordRequiredError.Value }, Errors(validator.Validate(_f.Settings, User(null))));

            var change = new ChangePasswordModelValidator();
            Assert.True(change.Validate(_f.Settings, new ChangePasswordModel { Guid = "k", Password = "Secret12", ConfirmPassword = "Secret12" }).IsValid);
            Assert.Equal(new string[] { Messages.ConfirmPasswordInvalidError.Value },
                Errors(change.Validate(_f.Settings, new ChangePasswordModel { Guid = "k", Password = "Secret12", ConfirmPassword = "Secret13" })));
            Assert.False(new RememberPasswordModelValidator().Validate(_f.Settings, new RememberPasswordModel { EmailAddress = "not-an-email" }).IsValid);
        }

        [Fact]
        public void Phone_must_fill_one_of_the_locality_masks()
        {
            var validator = new PhoneModelValidator();
            Assert.True(validator.Validate(_f.Settings, new PhoneModel { Number = "(555) 123-4567" }).IsValid);
            Assert.Equal(new string[] { Messages.PhoneInvalidError.Value }, Errors(validator.Validate(_f.Settings, new PhoneModel { Number = "555-1234" })));
            Assert.Equal(new string[] { Messages.PhoneInvalidError.Value }, Errors(validator.Validate(_f.Settings, new PhoneModel { Number = "555123456789" })));
            Assert.Equal(new string[] { Messages.PhoneRequiredError.Value }, Errors(validator.Validate(_f.Settings, new PhoneModel())));
            Assert.True(PhoneValidation.DoesPhoneMatchAvailableMask(_f.Settings, new PhoneModel { Number = "" }));
        }

        [Fact]
        public void Profile_checks_phones_address_cards_and_locker_pin()
        {
            var validator = new ProfileModelValidator();
            ProfileModel Profile() => new ProfileModel
            {
                FirstName = "Ann", LastName = "Lee", EmailAddress = "ann@example.com",
                PrimaryAddress = Address(),
                Phones = new List<PhoneModel> { new PhoneModel { Number = "5551234567" } }
            };
            Assert.True(validator.Validate(_f.Settings, Profile()).IsValid);

            var empty = new ProfileModel { Phones = new List<PhoneModel>() };
            Assert.Equal(new string[] { Messages.FirstNameRequiredError.Value, Messages.LastNameRequiredError.Value, Messages.EmailRequiredError.Value, Messages.PhoneRequiredError.Value, Messages.PrimaryAddressRequiredError.Value },
                Errors(validator.Validate(_f.Settings, empty)));

            var noZip = Profile();
            noZip.PrimaryAddress.Zip = "";
            Assert.Equal(new string[] { Messages.ZipRequiredError.Value }, Errors(validator.Validate(_f.Settings, noZip)));

            var locker = Profile();
            locker.Locker = "Y";
            Assert.Equal(CleaningServiceType.Lockers, locker.CleaningService);
            locker.LockerPIN = "12a4";
            Assert.Equal(new string[] { Messages.CreditCardRequiredError.Value, Messages.LockerPinInvalidError.Value }, Errors(validator.Validate(_f.Settings, locker)));
        }

        [Fact]
        public void Sign_up_steps_check_service_store_billing_and_user()
        {
            Assert.Equal(new string[] { Messages.CleaningServiceTypeRequiredError.Value },
                Errors(new SignUpServiceSelectorModelValidator().Validate(_f.Settings, new SignUpServiceSelectorModel())));
            Assert.True(new SignUpServiceSelectorModelValidator().Validate(_f.Settings, new SignUpServiceSelectorModel { CleaningServiceType = CleaningServiceType.Stores }).IsValid);
            Assert.Equal(new string[] { Messages.HomeStoreRequiredError.Value },
                Errors(new SignUpHomeStoreModelValidator().Validate(_f.Settings, new SignUpHomeStoreModel())));

            // cards are required for lockers and routes, not for stores (the settings' defaults)
            var billing = new SignUpBillingInfoModelValidator();
            Assert.Equal(new string[] { Messages.LockerPinRequiredError.Value, Messages.CardNumberRequiredError.Value, Messages.CardExpirationRequiredError.Value, Messages.PrimaryAddressRequiredError.Value },
                Errors(billing.Validate(_f.Settings, new SignUpBillingInfoModel(), CleaningServiceType.Lockers)));
            Assert.Equal(new string[] { Messages.CardNumberRequiredError.Value, Messages.CardExpirationRequiredError.Value, Messages.DeliveryAddressRequiredError.Value },
                Errors(billing.Validate(_f.Settings, new SignUpBillingInfoModel(), CleaningServiceType.PickupAndDelivery)));
            Assert.Equal(new string[] { Messages.CardNumberInvalidError.Value },
                Errors(billing.Validate(_f.Settings, new SignUpBillingInfoModel { LockerPin = "1234", CardNumber = "1234", CardExpiration = DateTime.Now.AddYears(1).ToString("MM/yy") }, CleaningServiceType.Lockers, ignoreAddress: true)));
            Assert.True(billing.Validate(_f.Settings, new SignUpBillingInfoModel { PrimaryAddress = Address() }, CleaningServiceType.Stores).IsValid);

            var user = new SignUpUserInfoModel { FirstName = "Ann", LastName = "Lee", Email = "ann@example.com", Password = "Secret12" };
            var userValidator = new SignUpUserInfoModelValidator();
            Assert.Equal(new string[] { Messages.PhoneRequiredError.Value }, Errors(userValidator.Validate(_f.Settings, user)));
            user.Phones.Add(new PhoneModel { Number = "5551234567" });
            user.Phones.Add(new PhoneModel { Number = "123" });
            Assert.Equal(new string[] { Messages.PhoneInvalidError.Value }, Errors(userValidator.Validate(_f.Settings, user)));
        }

        [Fact]
        public void Masks_format_phone_postal_card_and_expiry_input()
        {
            Assert.Equal("(555) 123-4567", MaskHelper.PhoneNumber("5551234567", "(###) ###-####"));
            Assert.Equal("(555) 12", MaskHelper.PhoneNumber("55512", "(###) ###-####"));
            var masks = new[] { "(###) ###-####", "###-####" };
            Assert.Equal("555-1234", MaskHelper.PhoneNumber("5551234", masks));
            Assert.Equal("(555) 123-4567", MaskHelper.PhoneNumber("555.123.4567", masks));
            Assert.Equal("anything", MaskHelper.PhoneNumber("anything", "*"));
            Assert.Equal("2175550111", MaskHelper.PhoneNumber("217-555-0111", new string[0]));

            Assert.Equal("K1A 0B1", MaskHelper.PostalCode("K1A0B1", new[] { "#####", "?#? #?#" }));
            Assert.Equal("62701", MaskHelper.PostalCode("62701", new[] { "#####", "?#? #?#" }));
            Assert.Equal("12/29", MaskHelper.ExpireDate("1229", "##/##"));
            Assert.Equal("4111 1111", MaskHelper.CreditCard("4111-1111", "#### #### #### ####"));
            Assert.True(MaskHelper.IsAllNumericMasks(new[] { "(###) ###-####" }));
            Assert.False(MaskHelper.IsNumericMask("?#? #?#"));
        }

        [Fact]
        public void Format_helpers_read_flags_and_locality_formats()
        {
            Assert.True(FormatHelper.StringToBoolean("Yes"));
            Assert.False(FormatHelper.StringToBoolean("off", true));
            Assert.True(FormatHelper.StringToBoolean("True"));
            Assert.True(FormatHelper.StringToBoolean("maybe", true));
            Assert.False(FormatHelper.TryStringToBoolean("maybe", out _));
            Assert.False(FormatHelper.TryStringToBoolean(null, out _));

            Assert.Equal("MM/dd/yyyy", FormatHelper.StringToDateFormat(" MM/DD/YYYY "));
            Assert.Equal("hh:mm tt", FormatHelper.StringToTimeFormat("HH:MM TT"));
            Assert.Equal(1.0, FormatHelper.MetersToMiles(FormatHelper.MilesToMeters(1.0)), 5);
        }
    }
}
