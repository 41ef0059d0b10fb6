/*
 * AutoMapper profile that converts the settings returned by the SPOT API into cached entity
 * objects, and converts those cached objects back into the API's return-object types. The
 * constructor registers both directions of the same pairs of types. The pairs form a tree: the
 * CustomerConnectSettings pair links to settings such as General, Email and Signup, and those link
 * in turn to smaller pairs such as Google, Facebook or the message templates. Maps into the cache
 * pass each entity's own Id and link Ids to the Ignore extension. Maps back to the response
 * declare no such exclusions.
 */
using AutoMapper;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    /// <summary>
    /// Profile holding the map definitions only; it keeps no state, and all work happens in the
    /// CreateMap calls made while it is constructed.
    /// </summary>
    [Preserve(AllMembers = true)]
    public class SPOTAPISettingsMapper : Profile
    {
        /// <summary>
        /// Runs both registration helpers so that one profile instance covers reading from and
        /// writing to the cache.
        /// </summary>
        public SPOTAPISettingsMapper()
        {
            // Registers the response-to-cache direction.
            MapToCache();
            // Registers the cache-to-response direction; without it, cached settings could not be
            // turned back into return objects through this profile.
            MapToResponse();
        }

        /// <summary>
        /// Each pair is declared plainly, with no ignored members; AutoMapper checks only
        /// destination members, so cache-only columns such as Id need no handling when mapping back
        /// to the return-object types.
        /// </summary>
        private void MapToResponse()
        {
            // Leaf and nested pairs are registered separately so that AutoMapper can reuse them
            // whenever a property's type is one of these pairs, for example inside the General or
            // CustomerConnect objects below.
            CreateMap<CachedGetSettings_RequestVisitsSetting, GetSettingsReturnObject_RequestVisitsSetting>();

            CreateMap<CachedGetSettings_RouteSetting, GetSettingsReturnObject_RouteSetting>();

            CreateMap<CachedGetSettings_CounterSetting, GetSettingsReturnObject_CounterSetting>();

            CreateMap<CachedGetSettings_SignupSetting, GetSettingsReturnObject_SignupSetting>();

            CreateMap<CachedGetSettings_PickupSetting, GetSettingsReturnObject_PickupSetting>();

            CreateMap<CachedGetSettings_SendMessageSetting, GetSettingsReturnObject_SendMessageSetting>();

            CreateMap<CachedGetSettings_DataFormatsSetting, GetSettingsReturnObject_DataFormatsSetting>();

            CreateMap<CachedGetSettings_CustomerReferralSetting, GetSettingsReturnObject_CustomerReferralSetting>();

            CreateMap<CachedGetSettings_GeocodingSetting, GetSettingsReturnObject_GeocodingSetting>();

            // Google and Facebook are nested under the AuthenticationProviders pair, so both need
            // their own maps before that parent can be mapped fully.
            CreateMap<CachedGetSettings_Google, GetSettingsReturnObject_Google>();

            CreateMap<CachedGetSettings_GoogleAdwordsSettings, GetSettingsReturnObject_GoogleAdwordsSettings>();

            CreateMap<CachedGetSettings_GoogleAnalyticsSettings, GetSettingsReturnObject_GoogleAnalyticsSettings>();

            CreateMap<CachedGetSettings_Facebook, GetSettingsReturnObject_Facebook>();

            CreateMap<CachedGetSettings_RecaptchaSettings, GetSettingsReturnObject_RecaptchaSettings>();

            CreateMap<CachedGetSettings_AuthenticationProvidersSetting, GetSettingsReturnObject_AuthenticationProvidersSetting>();

            // General pulls together several of the pairs above (geocoding, recaptcha, analytics
            // and others) through its nested properties.
            CreateMap<CachedGetSettings_GeneralSetting, GetSettingsReturnObject_GeneralSetting>();

            CreateMap<CachedGetSettings_SignupTemplate, GetSettingsReturnObject_SignupTemplate>();

            CreateMap<CachedGetSettings_SendMessageTemplate, GetSettingsReturnObject_SendMessageTemplate>();

            CreateMap<CachedGetSettings_ReferralTemplate, GetSettingsReturnObject_ReferralTemplate>();

            CreateMap<CachedGetSettings_PickupTemplate, GetSettingsReturnObject_PickupTemplate>();

            CreateMap<CachedGetSettings_PasswordReminderTemplate, GetSettingsReturnObject_PasswordReminderTemplate>();

            CreateMap<CachedGetSettings_CancellationTemplate, GetSettingsReturnObject_CancellationTemplate>();

            CreateMap<CachedGetSettings_ARPaymentTemplate, GetSettingsReturnObject_ARPaymentTemplate>();

            CreateMap<CachedGetSettings_AccountUpdateTemplate, GetSettingsReturnObject_AccountUpdateTemplate>();

            // Templates gathers the eight template pairs registered just above.
            CreateMap<CachedGetSettings_Templates, GetSettingsReturnObject_Templates>();

            CreateMap<CachedGetSettings_CreditCardsSetting, GetSettingsReturnObject_CreditCardsSetting>();

            CreateMap<CachedGetSettings_EmailSetting, GetSettingsReturnObject_EmailSetting>();

            CreateMap<CachedGetSettings_CancellationSetting, GetSettingsReturnObject_CancellationSetting>();

            CreateMap<CachedGetSettings_ARPaymentSetting, GetSettingsReturnObject_ARPaymentSetting>();

            CreateMap<CachedGetSettings_AccountUpdateSetting, GetSettingsReturnObject_AccountUpdateSetting>();

            // Root of the tree: mapping a cached CustomerConnectSettings object walks down through
            // every pair listed here.
            CreateMap<CachedGetSettings_CustomerConnectSettings, GetSettingsReturnObject_CustomerConnectSettings>();
        }

        /// <summary>
        /// Every cache map passes Id to the Ignore extension, and parent maps also pass one Id per
        /// linked child. When adding a new nested setting, register the pair in both directions and
        /// add its link Id to the parent's Ignore list here.
        /// </summary>
        private void MapToCache()
        {
            // Leaf entity: only its own Id is excluded, because the API object has nothing that
            // corresponds to it.
            CreateMap<GetSettingsReturnObject_RequestVisitsSetting, CachedGetSettings_RequestVisitsSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_RouteSetting, CachedGetSettings_RouteSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_CounterSetting, CachedGetSettings_CounterSetting>()
                .Ignore(x => x.Id);

            // RouteId and CounterId mirror the Route and Counter pairs registered above, which
            // Signup links to.
            CreateMap<GetSettingsReturnObject_SignupSetting, CachedGetSettings_SignupSetting>()
                .Ignore(x => x.Id)
                .Ignore(x => x.RouteId)
                .Ignore(x => x.CounterId);

            CreateMap<GetSettingsReturnObject_PickupSetting, CachedGetSettings_PickupSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_SendMessageSetting, CachedGetSettings_SendMessageSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_DataFormatsSetting, CachedGetSettings_DataFormatsSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_CustomerReferralSetting, CachedGetSettings_CustomerReferralSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_RecaptchaSettings, CachedGetSettings_RecaptchaSettings>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_GeocodingSetting, CachedGetSettings_GeocodingSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_GoogleAnalyticsSettings, CachedGetSettings_GoogleAnalyticsSettings>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_GoogleAdwordsSettings, CachedGetSettings_GoogleAdwordsSettings>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_Google, CachedGetSettings_Google>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_Facebook, CachedGetSettings_Facebook>()
                .Ignore(x => x.Id);

            // FacebookId and GoogleId pair with the Facebook and Google maps; the nested objects
            // themselves are still mapped through those maps.
            CreateMap<GetSettingsReturnObject_AuthenticationProvidersSetting, CachedGetSettings_AuthenticationProvidersSetting>()
                .Ignore(x => x.Id)
                .Ignore(x => x.FacebookId)
                .Ignore(x => x.GoogleId);

            // Eight link Ids, one for each settings pair that General links to:
            // AuthenticationProviders, CustomerReferral, DataFormats, SendMessage, Geocoding,
            // GoogleAdwords, GoogleAnalytics and Recaptcha.
            CreateMap<GetSettingsReturnObject_GeneralSetting, CachedGetSettings_GeneralSetting>()
                .Ignore(x => x.Id)
                .Ignore(x => x.AuthenticationProvidersId)
                .Ignore(x => x.CustomerReferralId)
                .Ignore(x => x.DataFormatsId)
                .Ignore(x => x.SendMessageId)
                .Ignore(x => x.GeocodingId)
                .Ignore(x => x.GoogleAdwordsId)
                .Ignore(x => x.GoogleAnalyticsId)
                .Ignore(x => x.RecaptchaId);

            CreateMap<GetSettingsReturnObject_SignupTemplate, CachedGetSettings_SignupTemplate>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_SendMessageTemplate, CachedGetSettings_SendMessageTemplate>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_ReferralTemplate, CachedGetSettings_ReferralTemplate>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_PickupTemplate, CachedGetSettings_PickupTemplate>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_PasswordReminderTemplate, CachedGetSettings_PasswordReminderTemplate>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_CancellationTemplate, CachedGetSettings_CancellationTemplate>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_ARPaymentTemplate, CachedGetSettings_ARPaymentTemplate>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_AccountUpdateTemplate, CachedGetSettings_AccountUpdateTemplate>()
                .Ignore(x => x.Id);

            // One link Id for each of the eight template pairs: ARPayment, AccountUpdate,
            // Cancellation, PasswordReminder, Pickup, Referral, SendMessage and Signup.
            CreateMap<GetSettingsReturnObject_Templates, CachedGetSettings_Templates>()
                .Ignore(x => x.Id)
                .Ignore(x => x.ARPaymentId)
                .Ignore(x => x.AccountUpdateId)
                .Ignore(x => x.CancellationId)
                .Ignore(x => x.PasswordReminderId)
                .Ignore(x => x.PickupId)
                .Ignore(x => x.ReferralId)
                .Ignore(x => x.SendMessageId)
                .Ignore(x => x.SignupId);

            CreateMap<GetSettingsReturnObject_CreditCardsSetting, CachedGetSettings_CreditCardsSetting>()
                .Ignore(x => x.Id);

            // TemplatesId links the email setting to the Templates object, which carries its own
            // eight template Ids.
            CreateMap<GetSettingsReturnObject_EmailSetting, CachedGetSettings_EmailSetting>()
                .Ignore(x => x.Id)
                .Ignore(x => x.TemplatesId);

            CreateMap<GetSettingsReturnObject_CancellationSetting, CachedGetSettings_CancellationSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_ARPaymentSetting, CachedGetSettings_ARPaymentSetting>()
                .Ignore(x => x.Id);

            CreateMap<GetSettingsReturnObject_AccountUpdateSetting, CachedGetSettings_AccountUpdateSetting>()
                .Ignore(x => x.Id);

            // Trace for a full response: its nine link Ids and its own Id go to Ignore here;
            // nested General is mapped through the General map, which ignores its eight Ids; its
            // AuthenticationProviders is mapped through that map, which ignores FacebookId and
            // GoogleId; and so on down to the leaves.
            CreateMap<GetSettingsReturnObject_CustomerConnectSettings, CachedGetSettings_CustomerConnectSettings>()
                .Ignore(x => x.Id)
                .Ignore(x => x.ARPaymentId)
                .Ignore(x => x.AccountUpdateId)
                .Ignore(x => x.CancellationId)
                .Ignore(x => x.GeneralId)
                .Ignore(x => x.PickupId)
                .Ignore(x => x.EmailId)
                .Ignore(x => x.CreditCardsId)
                .Ignore(x => x.RequestVisitsId)
                .Ignore(x => x.SignupId);
        }


    }
}
