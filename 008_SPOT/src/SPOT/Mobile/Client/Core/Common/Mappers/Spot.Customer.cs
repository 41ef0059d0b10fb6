/*
 * Registers two-way AutoMapper conversions among customer API models, UI models and cached
 * customer entities. Customer data from the API fills UI models and is stored in a cache, and
 * cached rows can be turned back into API return objects. Calls elsewhere to map parent objects
 * reuse the child maps here for nested addresses, phones, cards and similar members. AutoMapper
 * gathers every map in the profile before it uses any of them, so the order of these calls does
 * not matter.
 */
using AutoMapper;

using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;

using System;

using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPICustomerMapper : Profile
    {
        /// <summary>
        /// Ignored members are never written by these maps, so they keep whatever the destination
        /// already holds or their default. This also stops AutoMapper configuration validation from
        /// reporting them as unmapped.
        /// </summary>
        public SPOTAPICustomerMapper()
        {
            // Customer
            CreateMap<SaveCustomerArgs_Address, AddressModel>()
                .Ignore(x => x.Latitude)
                .Ignore(x => x.Longitude)
                .Ignore(x => x.PostalCodeMask);


            CreateMap<SaveCustomerArgs_GeoLocation, GeoLocation>();




            CreateMap<GetCustomerReturnObject_Address, AddressModel>()
                .Ignore(x => x.Latitude)
                .Ignore(x => x.Longitude)
                .Ignore(x => x.PostalCodeMask);

            CreateMap<GetCustomerReturnObject_GeoLocation, GeoLocation>();


            // The API's CardInfo value goes into CardNumber, and the preformatted expiration goes
            // into CardExpiration. The UI-only members CardInfo, CardToken, IsNewCard and
            // PostalCode stay unset and must be filled separately.
            CreateMap<GetCustomerReturnObject_CreditCard, CreditCardModel>()
                .Ignore(x => x.CardInfo)
                .Ignore(x => x.CardToken)
                .Ignore(x => x.IsNewCard)
                .Ignore(x => x.PostalCode)
                .Map(x => x.CardNumber, src => src.CardInfo)
                .Map(x => x.CardExpiration, src => src.FormattedCardExpiration);

            CreateMap<GetCustomerReturnObject_Phone, PhoneModel>();

            CreateMap<GetCustomerReturnObject_Preference, ProfilePreferenceModel>();


            // Property names differ only by a Notification prefix, so each renamed pair is mapped
            // by hand in both directions. Same-named members still map by convention.
            CreateMap<GetCustomerReturnObject_Notification, NotificationModel>()
                .Map(x => x.TypeName, src => src.NotificationTypeName)
                .Map(x => x.TypeDescription, src => src.NotificationTypeDescription)
                .Map(x => x.MethodName, src => src.NotificationMethodName)
                .Map(x => x.MethodDescription, src => src.NotificationMethodDescription);

            // NotificationValue is not sent back from the UI model, so any value it carries must
            // be set after mapping.
            CreateMap<NotificationModel, SaveCustomerArgs_NotificationItem>()
                .Map(x => x.NotificationTypeName, src => src.TypeName)
                .Map(x => x.NotificationTypeDescription, src => src.TypeDescription)
                .Map(x => x.NotificationMethodName, src => src.MethodName)
                .Map(x => x.NotificationMethodDescription, src => src.MethodDescription)
                .Ignore(x => x.NotificationValue);

            // The route info maps go both ways, so an edited RouteInfoModel can be sent back in
            // the save arguments.
            CreateMap<GetCustomerReturnObject_CustomerRouteInfo, RouteInfoModel>();
            CreateMap<RouteInfoModel, SaveCustomerArgs_CustomerRouteInfo>();


            // RoutePending uses an exact, case-sensitive comparison, so a RequestState of "RP"
            // gives true, while "rp" or "RP " gives false.
            CreateMap<GetCustomerReturnObject, ProfileModel>()
                .Map(x => x.RouteInfo, src => src.CustomerRouteInfo)
                .Map(x => x.RoutePending, src => src.RequestState.Equals("RP"));

            // Cached
            CreateMap<GetCustomerReturnObject, CachedGetCustomer>()
                .Ignore(x => x.Id)
                .Ignore(x => x.PrimaryAddressId)
                .Ignore(x => x.PrimaryGeoLocationId)
                .Ignore(x => x.BillingAddressId)
                .Ignore(x => x.BillingGeoLocationId)
                .Ignore(x => x.DeliveryAddressId)
                .Ignore(x => x.DeliveryGeoLocationId)
                .Ignore(x => x.CustomerRouteInfoId);

            // Id and parent-key members on the cached entities are skipped, so mapping fresh API
            // data never overwrites the keys the cache rows hold.
            CreateMap<GetCustomerReturnObject_Address, CachedGetCustomer_Address>()
                .Ignore(x => x.Id);

            CreateMap<GetCustomerReturnObject_GeoLocation, CachedGetCustomer_GeoLocation>()
                .Ignore(x => x.Id);

            CreateMap<GetCustomerReturnObject_Phone, CachedGetCustomer_Phone>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetCustomerId);

            CreateMap<GetCustomerReturnObject_CreditCard, CachedGetCustomer_CreditCard>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetCustomerId);

            CreateMap<GetCustomerReturnObject_CustomField, CachedGetCustomer_CustomField>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetCustomerId);

            CreateMap<GetCustomerReturnObject_Notification, CachedGetCustomer_Notification>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetCustomerId);

            CreateMap<GetCustomerReturnObject_CustomerRouteInfo, CachedGetCustomer_CustomerRouteInfo>()
                .Ignore(x => x.Id);

            CreateMap<GetCustomerReturnObject_Preference, CachedGetCustomer_Preference>()
                .Ignore(x => x.Id)
                .Ignore(x => x.CachedGetCustomerId);


            // Note...some things are ignored just for API return of cached data
            CreateMap<CachedGetCustomer, GetCustomerReturnObject>()
                .Ignore(x => x.CustomFields);

            // The reverse maps ignore CustomFields on the top-level object, so a customer rebuilt
            // from cache has no custom fields filled in, even though a field-level map exists.
            CreateMap<CachedGetCustomer_Address, GetCustomerReturnObject_Address>();
            CreateMap<CachedGetCustomer_GeoLocation, GetCustomerReturnObject_GeoLocation>();
            CreateMap<CachedGetCustomer_Phone, GetCustomerReturnObject_Phone>();
            CreateMap<CachedGetCustomer_CreditCard, GetCustomerReturnObject_CreditCard>();
            CreateMap<CachedGetCustomer_CustomField, GetCustomerReturnObject_CustomField>();
            CreateMap<CachedGetCustomer_Notification, GetCustomerReturnObject_Notification>();
            CreateMap<CachedGetCustomer_CustomerRouteInfo, GetCustomerReturnObject_CustomerRouteInfo>();
            CreateMap<CachedGetCustomer_Preference, GetCustomerReturnObject_Preference>();


            // Cached CC Settings
            CreateMap<CachedGetCreditCardSettings, GetCreditCardSettingsReturnObject>();
            // _Id is left alone when settings are written to the cache, for the same reason the
            // customer entity keys are skipped.
            CreateMap<GetCreditCardSettingsReturnObject, CachedGetCreditCardSettings>()
                .Ignore(x => x._Id);

        }
    }
}
