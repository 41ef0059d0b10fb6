/*
 * Models the settings response. CustomerConnectSettings groups the settings by section, and each
 * section and email template is its own class. Their properties map JSON keys that contain spaces,
 * such as "Send Customer Email", through Newtonsoft JsonProperty attributes. Values are held as
 * strings even where a key names a flag, a port or a switch, and interpreting them is left to the
 * code that reads them. The email section nests a Templates object, and the template classes shown
 * here share one seven-key shape.
 */
using System;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetSettingsReturnObject : ISPOTAPIReturnObject
    {
        /// <summary>
        /// Null when the response has no CustomerConnectSettings object. Each section below is
        /// likewise null when its key is absent.
        /// </summary>
        public GetSettingsReturnObject_CustomerConnectSettings CustomerConnectSettings { get; set; }
    }
    public class GetSettingsReturnObject_CustomerConnectSettings
    {
        /// <summary>
        /// The JSON key must match the attribute string, spaces included, not the property name.
        /// Renaming the property is harmless, but editing the string means the old key no longer
        /// fills the property and it stays null.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("Account Update")]
        public GetSettingsReturnObject_AccountUpdateSetting AccountUpdate { get; set; }

        [Newtonsoft.Json.JsonProperty("AR Payment")]
        public GetSettingsReturnObject_ARPaymentSetting ARPayment { get; set; }

        [Newtonsoft.Json.JsonProperty("Cancellation")]
        public GetSettingsReturnObject_CancellationSetting Cancellation { get; set; }

        [Newtonsoft.Json.JsonProperty("Credit Cards")]
        public GetSettingsReturnObject_CreditCardsSetting CreditCards { get; set; }

        [Newtonsoft.Json.JsonProperty("Email")]
        public GetSettingsReturnObject_EmailSetting Email { get; set; }

        [Newtonsoft.Json.JsonProperty("General")]
        public GetSettingsReturnObject_GeneralSetting General { get; set; }

        [Newtonsoft.Json.JsonProperty("Pickup")]
        public GetSettingsReturnObject_PickupSetting Pickup { get; set; }

        [Newtonsoft.Json.JsonProperty("Signup")]
        public GetSettingsReturnObject_SignupSetting Signup { get; set; }

        [Newtonsoft.Json.JsonProperty("Request Visits")]
        public GetSettingsReturnObject_RequestVisitsSetting RequestVisits { get; set; }

        /// <summary>
        /// Has no JsonProperty, so it binds to a key named Timestamp. When the response lacks that
        /// key, the property keeps zero ticks, the smallest DateTime value.
        /// </summary>
        public DateTime Timestamp { get; set; } = new DateTime(0L);
    }
    /// <summary>
    /// Holds the eight account update keys. Every value, including the Show and Send keys, is
    /// stored as text, and nothing here parses it.
    /// </summary>
    public class GetSettingsReturnObject_AccountUpdateSetting
    {
        [Newtonsoft.Json.JsonProperty("Bypass Web Requests")]
        public string BypassWebRequests { get; set; }

        [Newtonsoft.Json.JsonProperty("Send Customer Email")]
        public string SendCustomerEmail { get; set; }

        [Newtonsoft.Json.JsonProperty("Send Manager Email")]
        public string SendManagerEmail { get; set; }

        [Newtonsoft.Json.JsonProperty("Show Billing Address")]
        public string ShowBillingAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("Show Cash Credit")]
        public string ShowCashCredit { get; set; }

        [Newtonsoft.Json.JsonProperty("Show Delivery Address")]
        public string ShowDeliveryAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("Show Rewards Points")]
        public string ShowRewardsPoints { get; set; }

        [Newtonsoft.Json.JsonProperty("Submitted Message")]
        public string SubmittedMessage { get; set; }
    }
    /// <summary>
    /// These two email keys also appear in the account update and cancellation sections. Each class
    /// maps them separately, so each section's values are read on their own.
    /// </summary>
    public class GetSettingsReturnObject_ARPaymentSetting
    {
        [Newtonsoft.Json.JsonProperty("Send Customer Email")]
        public string SendCustomerEmail { get; set; }

        [Newtonsoft.Json.JsonProperty("Send Manager Email")]
        public string SendManagerEmail { get; set; }
    }
    /// <summary>
    /// "Menu Synonym" is the only key here that the account update section does not also have.
    /// </summary>
    public class GetSettingsReturnObject_CancellationSetting
    {
        [Newtonsoft.Json.JsonProperty("Bypass Web Requests")]
        public string BypassWebRequests { get; set; }

        [Newtonsoft.Json.JsonProperty("Menu Synonym")]
        public string MenuSynonym { get; set; }

        [Newtonsoft.Json.JsonProperty("Send Customer Email")]
        public string SendCustomerEmail { get; set; }

        [Newtonsoft.Json.JsonProperty("Send Manager Email")]
        public string SendManagerEmail { get; set; }
    }
    /// <summary>
    /// Both values are strings, Enable Tokens included.
    /// </summary>
    public class GetSettingsReturnObject_CreditCardsSetting
    {
        [Newtonsoft.Json.JsonProperty("Enable Tokens")]
        public string EnableTokens { get; set; }

        [Newtonsoft.Json.JsonProperty("Credit Card Profile")]
        public string CreditCardProfile { get; set; }
    }
    /// <summary>
    /// Holds mail server settings and sender identity. SMTP Port and Use SSL arrive as strings, so
    /// any numeric or true/false use needs parsing by the reader.
    /// </summary>
    public class GetSettingsReturnObject_EmailSetting
    {
        [Newtonsoft.Json.JsonProperty("Customer Email Redirect")]
        public string CustomerEmailRedirect { get; set; }

        [Newtonsoft.Json.JsonProperty("Manager Email")]
        public string ManagerEmail { get; set; }

        [Newtonsoft.Json.JsonProperty("SMTP Server")]
        public string SMTPServer { get; set; }

        [Newtonsoft.Json.JsonProperty("SMTP Port")]
        public string SMTPPort { get; set; }

        [Newtonsoft.Json.JsonProperty("SMTP Username")]
        public string SMTPUsername { get; set; }

        [Newtonsoft.Json.JsonProperty("SMTP Password")]
        public string SMTPPassword { get; set; }

        [Newtonsoft.Json.JsonProperty("Template Directory")]
        public string TemplateDirectory { get; set; }

        [Newtonsoft.Json.JsonProperty("Use SSL")]
        public string UseSSL { get; set; }

        /// <summary>
        /// This is the only nested object in the section; every other key here is a string.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("Templates")]
        public GetSettingsReturnObject_Templates Templates { get; set; }

        /// <summary>
        /// These sender fields sit at section level. Each template also carries its own From and On
        /// Behalf Of keys.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("From Address")]
        public string FromAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("From Name")]
        public string FromName { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Address")]
        public string OnBehalfOfAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Name")]
        public string OnBehalfOfName { get; set; }
    }
    /// <summary>
    /// Has one property for each email template key. Some keys share names with the
    /// CustomerConnectSettings sections, but the classes are distinct types.
    /// </summary>
    public class GetSettingsReturnObject_Templates
    {
        [Newtonsoft.Json.JsonProperty("Account Update")]
        public GetSettingsReturnObject_AccountUpdateTemplate AccountUpdate { get; set; }

        [Newtonsoft.Json.JsonProperty("AR Payment")]
        public GetSettingsReturnObject_ARPaymentTemplate ARPayment { get; set; }

        [Newtonsoft.Json.JsonProperty("Cancellation")]
        public GetSettingsReturnObject_CancellationTemplate Cancellation { get; set; }

        /// <summary>
        /// Password Reminder, Referral and Send Message have templates but no matching section in
        /// CustomerConnectSettings.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("Password Reminder")]
        public GetSettingsReturnObject_PasswordReminderTemplate PasswordReminder { get; set; }

        [Newtonsoft.Json.JsonProperty("Pickup")]
        public GetSettingsReturnObject_PickupTemplate Pickup { get; set; }

        [Newtonsoft.Json.JsonProperty("Referral")]
        public GetSettingsReturnObject_ReferralTemplate Referral { get; set; }

        [Newtonsoft.Json.JsonProperty("Send Message")]
        public GetSettingsReturnObject_SendMessageTemplate SendMessage { get; set; }

        [Newtonsoft.Json.JsonProperty("Signup")]
        public GetSettingsReturnObject_SignupTemplate Signup { get; set; }
    }
    /// <summary>
    /// Shares its seven keys with the AR payment, cancellation, password reminder and pickup
    /// template classes. Each is a separate class, so a key added to one is not added to the
    /// others.
    /// </summary>
    public class GetSettingsReturnObject_AccountUpdateTemplate
    {
        [Newtonsoft.Json.JsonProperty("From Address")]
        public string FromAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("Subject")]
        public string Subject { get; set; }

        [Newtonsoft.Json.JsonProperty("Body")]
        public string Body { get; set; }

        [Newtonsoft.Json.JsonProperty("Filename")]
        public string Filename { get; set; }

        [Newtonsoft.Json.JsonProperty("From Name")]
        public string FromName { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Address")]
        public string OnBehalfOfAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Name")]
        public string OnBehalfOfName { get; set; }
    }
    /// <summary>
    /// Has the same seven keys as the account update template, mapped separately.
    /// </summary>
    public class GetSettingsReturnObject_ARPaymentTemplate
    {
        [Newtonsoft.Json.JsonProperty("From Address")]
        public string FromAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("Subject")]
        public string Subject { get; set; }

        [Newtonsoft.Json.JsonProperty("Body")]
        public string Body { get; set; }

        [Newtonsoft.Json.JsonProperty("Filename")]
        public string Filename { get; set; }

        [Newtonsoft.Json.JsonProperty("From Name")]
        public string FromName { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Address")]
        public string OnBehalfOfAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Name")]
        public string OnBehalfOfName { get; set; }
    }
    /// <summary>
    /// Has the same seven keys as the account update template. Edits to one template class must be
    /// repeated in the others by hand.
    /// </summary>
    public class GetSettingsReturnObject_CancellationTemplate
    {
        [Newtonsoft.Json.JsonProperty("From Address")]
        public string FromAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("Subject")]
        public string Subject { get; set; }

        [Newtonsoft.Json.JsonProperty("Body")]
        public string Body { get; set; }

        [Newtonsoft.Json.JsonProperty("Filename")]
        public string Filename { get; set; }

        [Newtonsoft.Json.JsonProperty("From Name")]
        public string FromName { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Address")]
        public string OnBehalfOfAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Name")]
        public string OnBehalfOfName { get; set; }
    }
    /// <summary>
    /// Has the same seven-key shape as the other template classes.
    /// </summary>
    public class GetSettingsReturnObject_PasswordReminderTemplate
    {
        [Newtonsoft.Json.JsonProperty("From Address")]
        public string FromAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("Subject")]
        public string Subject { get; set; }

        [Newtonsoft.Json.JsonProperty("Body")]
        public string Body { get; set; }

        [Newtonsoft.Json.JsonProperty("Filename")]
        public string Filename { get; set; }

        [Newtonsoft.Json.JsonProperty("From Name")]
        public string FromName { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Address")]
        public string OnBehalfOfAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Name")]
        public string OnBehalfOfName { get; set; }
    }
    /// <summary>
    /// Has the same seven-key shape as the other template classes. The pickup section in
    /// CustomerConnectSettings is a different type.
    /// </summary>
    public class GetSettingsReturnObject_PickupTemplate
    {
        [Newtonsoft.Json.JsonProperty("From Address")]
        public string FromAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("Subject")]
        public string Subject { get; set; }

        [Newtonsoft.Json.JsonProperty("Body")]
        public string Body { get; set; }

        [Newtonsoft.Json.JsonProperty("Filename")]
        public string Filename { get; set; }

        [Newtonsoft.Json.JsonProperty("From Name")]
        public string FromName { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Address")]
        public string OnBehalfOfAddress { get; set; }

        [Newtonsoft.Json.JsonProperty("On Behalf Of Name")]
        public string OnBehalfOfName { get; set; }
    }
}
