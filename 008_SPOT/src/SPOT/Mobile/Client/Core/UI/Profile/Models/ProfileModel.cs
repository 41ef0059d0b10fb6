/*
 * Holds a customer profile as edited in the app and turns it into SaveCustomerArgs for the
 * service. The card-only MapToSaveCustomerArgs overload builds the args object with its new-card
 * and existing-card lists. The profile overload calls it first, then copies identity, contact,
 * locker and route fields, maps RouteInfo with AutoMapper, and converts phones, preferences, the
 * three addresses and notifications. CleaningService derives a kind of service from the locker and
 * route fields instead of storing one.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AutoMapper;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;

namespace SPOT.Mobile.Client.Core.UI.Profile.Models
{
    public class ProfileModel
    {
        public Guid AccountNodeID { get; set; }

        public string CustomerID { get; set; }

        public string CustomerKey { get; set; }

        public AddressModel BillingAddress { get; set; }

        public AddressModel DeliveryAddress { get; set; }

        public AddressModel PrimaryAddress { get; set; }

        public decimal? FBGoal { get; set; }

        public decimal FBPoints { get; set; }

        public string FBProgramName { get; set; }

        public string FBProgramType { get; set; }

        public string StoreName { get; set; }

        /// <summary>
        /// FirstName, LastName and EmailAddress are the only properties here with validation
        /// attributes.
        /// </summary>
        [NotDefaultValueRequired(ErrorMessage = "FirstName_Error_Required")]
        public string FirstName { get; set; }

        [NotDefaultValueRequired(ErrorMessage = "LastName_Error_Required")]
        public string LastName { get; set; }

        public DateTime? Birthdate { get; set; }

        /// <summary>
        /// CleaningService compares Locker with "Y", and a non-empty LockerPIN on its own also
        /// selects lockers.
        /// </summary>
        public string Locker { get; set; }

        public string LockerPIN { get; set; }

        public string BuildingName { get; set; }

        [NotDefaultValueRequired(ErrorMessage = "Email_Error_Required")]
        [EmailAddress(ErrorMessage = "Email_Error_Invalid")]
        public string EmailAddress { get; set; }

        public string EmailAddress2 { get; set; }

        public string EmailAddress3 { get; set; }

        public string EmailAddress4 { get; set; }

        public string CleaningInstructions { get; set; }

        /// <summary>
        /// RouteID is a non-nullable Guid, and CleaningService treats Guid.Empty as no route.
        /// </summary>
        public Guid RouteID { get; set; }

        public string RouteName { get; set; }

        public RouteInfoModel RouteInfo { get; set; }

        public bool RoutePending { get; set; }

        public decimal CashCreditBalance { get; set; }

        public bool IsAR { get; set; }

        public decimal ARBalance { get; set; }

        public decimal ARBilledCurrent { get; set; }

        public decimal ARBilled30 { get; set; }

        public decimal ARBilled60 { get; set; }

        public decimal ARBilled90 { get; set; }

        public int InProcessOrderCount { get; set; }

        public int ReadyOrderCount { get; set; }

        /// <summary>
        /// These lists start empty, so the mapping methods can enumerate them without null checks;
        /// if one is set to null, MapToSaveCustomerArgs throws.
        /// </summary>
        public List<CreditCardModel> CreditCards { get; set; } = new List<CreditCardModel>();

        public List<PhoneModel> Phones { get; set; } = new List<PhoneModel>();

        public List<ProfilePreferenceModel> Preferences { get; set; } = new List<ProfilePreferenceModel>();

        public List<NotificationModel> Notifications { get; set; } = new List<NotificationModel>();

        /// <summary>
        /// Picks a kind of service by priority. A locker PIN or Locker "Y" wins even when a route
        /// is set. Otherwise a route name or a non-empty RouteID gives pickup and delivery, and
        /// anything else falls back to stores. Example: empty LockerPIN, Locker "N" and a set
        /// RouteID give PickupAndDelivery.
        /// </summary>
        public CleaningServiceType CleaningService
        {
            get
            {
                if (!string.IsNullOrEmpty(LockerPIN) || Locker == "Y")
                    return CleaningServiceType.Lockers;

                if (!string.IsNullOrEmpty(RouteName) || RouteID != Guid.Empty)
                    return CleaningServiceType.PickupAndDelivery;

                return CleaningServiceType.Stores;
            }
        }

        /// <summary>
        /// The trimming changes the passed card objects in place, so callers see trimmed values
        /// afterwards. New cards with a non-empty number become CreditCardsToSave items carrying
        /// token, number, expiration and postal code. Existing cards become CreditCards items
        /// carrying only id, ordinal, deletion mark and primary flag, so other edits to them are
        /// not sent. A null list throws.
        /// </summary>
        public static SaveCustomerArgs MapToSaveCustomerArgs(string customerID, List<CreditCardModel> creditCards)
        {
            // card numbers and expirations are trimmed (leading and trailing spaces removed)
            // before they are sent to the service

            creditCards.ForEach(c => c.CardNumber = c.CardNumber?.Trim());
            creditCards.ForEach(c => c.CardExpiration = c.CardExpiration?.Trim());

            // Only the first card flagged SetPrimary counts. A new card is marked primary when its
            // number equals that card's number, while existing cards keep their own flag. With no
            // flagged card, primaryCC?.CardNumber is null, and no new card matches it because
            // cards with null or empty numbers are filtered out.
            var primaryCC = creditCards.FirstOrDefault(r => r.SetPrimary);
            return new SaveCustomerArgs()
            {
                CustomerID = customerID,
                CreditCardsToSave = creditCards.Where(c => c.IsNewCard && !string.IsNullOrEmpty(c.CardNumber))
                    .Select(c => new SaveCustomerArgs_CreditCardsToSaveItem()
                    {
                        Token = c.CardToken,
                        Number = c.CardNumber,
                        Expiration = c.CardExpiration,
                        PostCode = c.PostalCode,
                        SetPrimary = c.CardNumber == primaryCC?.CardNumber
                    }).ToList(),
                CreditCards = creditCards.Where(c => !c.IsNewCard)
                    .Select(c => new SaveCustomerArgs_CreditCard()
                    {
                        CardId = c.CardId,
                        CardOrdinal = c.CardOrdinal,
                        MarkDeleted = c.MarkDeleted,
                        SetPrimary = c.SetPrimary
                    }).ToList()
            };
        }

        /// <summary>
        /// Starts from the card-only overload, which trims the profile's card list in place, then
        /// fills in the remaining fields; a null profile throws.
        /// </summary>
        public static SaveCustomerArgs MapToSaveCustomerArgs(ProfileModel profile)
        {
            SaveCustomerArgs args = MapToSaveCustomerArgs(profile.CustomerID, profile.CreditCards);

            args.AccountNodeID = profile.AccountNodeID;
            args.RouteID = profile.RouteID;
            args.CustomerID = profile.CustomerID;
            args.FirstName = profile.FirstName;
            args.LastName = profile.LastName;
            args.Birthdate = profile.Birthdate;
            args.EmailAddress = profile.EmailAddress;
            args.EmailAddress2 = profile.EmailAddress2;
            args.EmailAddress3 = profile.EmailAddress3;
            args.EmailAddress4 = profile.EmailAddress4;
            args.CleaningInstructions = profile.CleaningInstructions;
            args.Locker = profile.Locker;
            args.LockerPIN = profile.LockerPIN;
            args.BuildingName = profile.BuildingName;

            // Converts RouteInfo into the args' route info through AutoMapper's configured
            // mapping.
            var customerInfo = args.CustomerRouteInfo = Mapper.Map<SaveCustomerArgs_CustomerRouteInfo>(profile.RouteInfo);

            // Phones with a null or empty number are dropped, and PhoneType is sent as its
            // ToString text.
            args.Phones = profile.Phones.Where(p => !string.IsNullOrEmpty(p.Number))
                .Select(p => new SaveCustomerArgs_PhoneItem()
                {
                    Number = p.Number,
                    PhoneType = p.PhoneType.ToString(),
                    PhoneMask = p.PhoneMask
                }).ToList();

            // Every preference is sent, including ones with empty names or values.
            args.Preferences = profile.Preferences.Select(r => new SaveCustomerArgs_PreferencesItem()
            {
                Name = r.Name,
                Value = r.Value
            }).ToList();

            // Each address block is built only when that address is non-null, so a missing address
            // leaves that args field unset here. Address1 becomes a single space when the
            // address's ToString text is null or empty; otherwise the stored Address1 is sent. For
            // example, an address whose ToString returns "" sends " ". The coordinates go into a
            // separate geo-location object.
            if (profile.PrimaryAddress != null)
            {
                args.PrimaryAddress = new SaveCustomerArgs_Address()
                {
                    Address1 = !string.IsNullOrEmpty(profile.PrimaryAddress.ToString()) ? profile.PrimaryAddress.Address1 : " ",
                    Address2 = profile.PrimaryAddress.Address2,
                    Addressee = profile.PrimaryAddress.Addressee,
                    City = profile.PrimaryAddress.City,
                    State = profile.PrimaryAddress.State,
                    Zip = profile.PrimaryAddress.Zip
                };
                args.PrimaryGeoLocation = new SaveCustomerArgs_GeoLocation()
                {
                    Latitude = profile.PrimaryAddress.Latitude,
                    Longitude = profile.PrimaryAddress.Longitude,
                };
            }

            // The billing address follows the same null check and single-space Address1 rule as
            // the primary address.
            if (profile.BillingAddress != null)
            {
                args.BillingAddress = new SaveCustomerArgs_Address()
                {
                    Address1 = !string.IsNullOrEmpty(profile.BillingAddress.ToString()) ? profile.BillingAddress.Address1 : " ",
                    Address2 = profile.BillingAddress.Address2,
                    Addressee = profile.BillingAddress.Addressee,
                    City = profile.BillingAddress.City,
                    State = profile.BillingAddress.State,
                    Zip = profile.BillingAddress.Zip
                };
                args.BillingGeoLocation = new SaveCustomerArgs_GeoLocation()
                {
                    Latitude = profile.BillingAddress.Latitude,
                    Longitude = profile.BillingAddress.Longitude,
                };
            }

            // The delivery address uses the same pattern again.
            if (profile.DeliveryAddress != null)
            {
                args.DeliveryAddress = new SaveCustomerArgs_Address()
                {
                    Address1 = !string.IsNullOrEmpty(profile.DeliveryAddress.ToString()) ? profile.DeliveryAddress.Address1 : " ",
                    Address2 = profile.DeliveryAddress.Address2,
                    Addressee = profile.DeliveryAddress.Addressee,
                    City = profile.DeliveryAddress.City,
                    State = profile.DeliveryAddress.State,
                    Zip = profile.DeliveryAddress.Zip
                };
                args.DeliveryGeoLocation = new SaveCustomerArgs_GeoLocation()
                {
                    Latitude = profile.DeliveryAddress.Latitude,
                    Longitude = profile.DeliveryAddress.Longitude,
                };
            }

            // Each notification is copied one to one into the service's type and method name and
            // description fields.
            args.Notifications = profile.Notifications.Select(n => new SaveCustomerArgs_NotificationItem()
            {
                NotificationTypeName = n.TypeName,
                NotificationTypeDescription = n.TypeDescription,
                NotificationMethodName = n.MethodName,
                NotificationMethodDescription = n.MethodDescription
            }).ToList();

            return args;
        }
    }
}
