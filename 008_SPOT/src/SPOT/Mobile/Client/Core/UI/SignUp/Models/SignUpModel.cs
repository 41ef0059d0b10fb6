using System;
using System.Collections.Generic;
using System.Linq;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Models
{
    public class SignUpModel
    {
        public SignUpUserInfoModel UserInfo { get; set; } = new SignUpUserInfoModel();

        public SignUpServiceSelectorModel ServiceSelector { get; set; } = new SignUpServiceSelectorModel();

        public SignUpHomeStoreModel HomeStore { get; set; } = new SignUpHomeStoreModel();

        public SignUpBillingInfoModel BillingInfo { get; set; } = new SignUpBillingInfoModel();

        public bool AcceptTerms { get; set; }

        public bool AcceptTermsBypass { get; set; }
        
        public Guid RouteID { get; set; }

        public Guid RouteStoreID { get; set; }

        public bool RouteValidated { get; set; }

        public MultiCustomerStop[] RouteMultiStops { get; set; }

        public Guid RouteStopID { get; set; }

        public SaveSignUpAttemptArgs SignUpAttempt { get; set; } = new SaveSignUpAttemptArgs
        {
            SignupType = 2.ToString()
        };

        public string AuthProviderName { get; set; }

        public string AuthUserId { get; set; }

        public string AuthToken { get; set; }

        public SaveCustomerArgs MapToSaveCustomerArgs()
        {
            SaveCustomerArgs args = new SaveCustomerArgs
            {
                FirstName = UserInfo.FirstName,
                LastName = UserInfo.LastName,
                Birthdate = UserInfo.Birthdate,
                EmailAddress = UserInfo.Email,
                Password = UserInfo.Password,
                AwardID = UserInfo.PromoCode,
                ReferralCode = UserInfo.ReferralCode,
                SignupOrigin = "M",
                AuthProvider = new SaveCustomerArgs_AuthProviderInfo
                {
                    AuthProvider = AuthProviderName,
                    UserId = AuthUserId,
                    AuthToken = AuthToken
                },
                CustomerRouteInfo = new SaveCustomerArgs_CustomerRouteInfo
                {
                    PickupInstructions = BillingInfo.Notes
                },
                Phones = UserInfo.Phones.Where(p => !string.IsNullOrEmpty(p.Number))
                                        .Select(p => new SaveCustomerArgs_PhoneItem
                                        {
                                            Number = p.Number,
                                            PhoneType = p.PhoneType.ToString(),
                                            PhoneMask = p.PhoneMask
                                        }).ToList(),
                PrimaryAddress = new SaveCustomerArgs_Address
                {
                    Address1 = BillingInfo.PrimaryAddress?.Address1,
                    Address2 = BillingInfo.PrimaryAddress?.Address2,
                    Addressee = BillingInfo.PrimaryAddress?.Addressee,
                    City = BillingInfo.PrimaryAddress?.City,
                    State = BillingInfo.PrimaryAddress?.State,
                    Zip = BillingInfo.PrimaryAddress?.Zip
                },
                Latitude = BillingInfo.PrimaryAddress?.Latitude.ToString(),
                Longitude = BillingInfo.PrimaryAddress?.Longitude.ToString(),
                Notifications = new List<SaveCustomerArgs_NotificationItem>()
            };

            if (BillingInfo.RouteService == Common.Enums.RouteServiceType.OnDemand)
            {
                args.CustomerRouteInfo.PickupType = (int)Common.Enums.CustomerPickupType.OneTime;
                args.CustomerRouteInfo.PickupAddressType = (int)Common.Enums.AddressType.Home;
                args.CustomerRouteInfo.DeliveryType = (int)Common.Enums.CustomerDeliveryType.OneTime;
                args.CustomerRouteInfo.DeliveryAddressType = (int)Common.Enums.AddressType.Home;
                args.UseRouteRules = true;
            }

            args.CreditCardsToSave = new List<SaveCustomerArgs_CreditCardsToSaveItem>();

            if (!string.IsNullOrEmpty(BillingInfo.CardToken))
            {
                args.CreditCardsToSave.Add(new SaveCustomerArgs_CreditCardsToSaveItem
                {
                    Token = BillingInfo.CardToken,
                    Expiration = BillingInfo.CardExpiration,
                    PostCode = BillingInfo.PostalCode
                });
            }
            else if (!string.IsNullOrEmpty(BillingInfo.CardNumber))
            {
                args.CreditCardsToSave.Add(new SaveCustomerArgs_CreditCardsToSaveItem
                {
                    Number = BillingInfo.CardNumber,
                    Expiration = BillingInfo.CardExpiration,
                    PostCode = BillingInfo.PostalCode
                });
            }

            // ServiceType
            if (ServiceSelector.CleaningServiceType == Common.Enums.CleaningServiceType.Lockers)
            {
                args.Locker = "Y";
                args.LockerPIN = BillingInfo.LockerPin;
                args.BuildingName = BillingInfo.BuildingName;
            }
            else if (ServiceSelector.CleaningServiceType == Common.Enums.CleaningServiceType.Stores)
            {
                args.ServiceType = "RETAIL";
                args.AccountNodeID = HomeStore.StoreId;
            }
            else if (ServiceSelector.CleaningServiceType == Common.Enums.CleaningServiceType.PickupAndDelivery)
            {
                args.ServiceType = "DELIVERY";
                args.AccountNodeID = RouteStoreID;
                args.RouteID = RouteID;
            }

            args.AcceptTermsBypass = AcceptTermsBypass;
            args.AcceptTerms = AcceptTerms;

            return args;
        }
    }
}
