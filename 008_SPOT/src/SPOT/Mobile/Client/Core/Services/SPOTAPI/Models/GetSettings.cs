using Newtonsoft.Json;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_GeneralSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Authentication Providers")]
		public GetSettingsReturnObject_AuthenticationProvidersSetting AuthenticationProviders { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Brand Name")]
		public string BrandName { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Customer Referral")]
		public GetSettingsReturnObject_CustomerReferralSetting CustomerReferral { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Data Formats")]
		public GetSettingsReturnObject_DataFormatsSetting DataFormats { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enable Captcha")]
		public string EnableCaptcha { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enable Two Way Messaging")]
		public string EnableTwoWayMessaging { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Gift Cards Menu Enabled")]
		public string GiftCardsMenuEnabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Hide Prices On Order View")]
		public string HidePricesOnOrderView { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Kiosk Menu Enabled")]
		public string KioskMenuEnabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Locality")]
		public string Locality { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Logo Icon")]
		public string LogoIcon { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Orders Menu Enabled")]
		public string OrdersMenuEnabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Phone Mask")]
		public string PhoneMask { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Route Scheduling")]
		public string RouteScheduling { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Send Message")]
		public GetSettingsReturnObject_SendMessageSetting SendMessage { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Theme")]
		public string Theme { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Theme Custom URL")]
		public string ThemeCustomURL { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Additional CSS URL")]
		public string AdditionalCSSURL { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Show Header")]
		public string ShowHeader { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Show Footer")]
		public string ShowFooter { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("User")]
		public string User { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Workstation")]
		public string Workstation { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Date Format")]
		public string DateFormat { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enable Contact")]
		public string EnableContact { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enable Messages")]
		public string EnableMessages { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Geocoding")]
		public GetSettingsReturnObject_GeocodingSetting Geocoding { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Gift Card Balance Check Enabled")]
		public string GiftCardBalanceCheckEnabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Google Adwords")]
		public GetSettingsReturnObject_GoogleAdwordsSettings GoogleAdwords { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Google Analytics")]
		public GetSettingsReturnObject_GoogleAnalyticsSettings GoogleAnalytics { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Show Enable Delivery Button")]
		public string ShowEnableDeliveryButton { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Recaptcha")]
		public GetSettingsReturnObject_RecaptchaSettings Recaptcha { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_RecaptchaSettings
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Site Key")]
		public string SiteKey { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_GoogleAnalyticsSettings
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Google Analytics Enabled")]
		public string GoogleAnalyticsEnabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Account Key")]
		public string AccountKey { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Cross Domain Linker")]
		public string CrossDomainLinker { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Cross Link Domains")]
		public string CrossLinkDomains { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_GoogleAdwordsSettings
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Conversion ID")]
		public string ConversionID { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_GeocodingSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enabled")]
		public string Enabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("AddressLookupMethod")]
		public string AddressLookupMethod { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Google API Key")]
		public string GoogleAPIKey { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_AuthenticationProvidersSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Facebook")]
		public GetSettingsReturnObject_Facebook Facebook { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Google")]
		public GetSettingsReturnObject_Google Google { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_Facebook
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enabled")]
		public string Enabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("AppID")]
		public string AppID { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("AppSecret")]
		public string AppSecret { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_Google
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enabled")]
		public string Enabled { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("ClientID")]
		public string ClientID { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_CustomerReferralSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enable Customer Referral")]
		public string EnableCustomerReferral { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Referral Coupon")]
		public string ReferralCoupon { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Referral Incentive Rate")]
		public string ReferralIncentiveRate { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Referral Expiration Period")]
		public string ReferralExpirationPeriod { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Referring Customer Minimum Rating")]
		public string ReferringCustomerMinimumRating { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_DataFormatsSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Date Format")]
		public string DateFormat { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Language Tag")]
		public string LanguageTag { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Phone Mask")]
		public string PhoneMask { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Postal Code Mask")]
		public string PostalCodeMask { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_SendMessageSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Recipient Group")]
		public string RecipientGroup { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Recipient User")]
		public string RecipientUser { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Sender User")]
		public string SenderUser { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_PickupSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Delivery Date Selection")]
		public string AllowDeliveryDateSelection { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Non-Route Pickup")]
		public string AllowNonRoutePickup { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Time Selection")]
		public string AllowTimeSelection { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Bypass Web Requests")]
		public string BypassWebRequests { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Menu Synonym")]
		public string MenuSynonym { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Minimum Days After Pickup")]
		public string MinimumDaysAfterPickup { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Send Customer Email")]
		public string SendCustomerEmail { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Send Manager Email")]
		public string SendManagerEmail { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Terms and Conditions Acceptance Required")]
		public string TermsAndConditionsAcceptanceRequired { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Terms and Conditions URL")]
		public string TermsAndConditionsURL { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_SignupSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Bypass Web Requests")]
		public string BypassWebRequests { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Counter")]
		public GetSettingsReturnObject_CounterSetting Counter { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Default Route Name")]
		public string DefaultRouteName { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Default Store")]
		public string DefaultStore { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Default Store Id")]
		public string DefaultStoreId { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Menu Synonym")]
		public string MenuSynonym { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Prompt for Credit Card")]
		public string PromptforCreditCard { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Route")]
		public GetSettingsReturnObject_RouteSetting Route { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enforce Manual Route Assignment")]
		public string EnforceManualRouteAssignment { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Failed Automatic Route Assignment")]
		public string FailedAutomaticRouteAssignment { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Failed Automatic Route Assignment - Message")]
		public string FailedAutomaticRouteAssignmentMessage { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Send Customer Email")]
		public string SendCustomerEmail { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Send Manager Email")]
		public string SendManagerEmail { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Submitted Message")]
		public string SubmittedMessage { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Locker Delivery")]
		public string AllowLockerDelivery { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Promo Code")]
		public string AllowPromoCode { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Comments on Signup")]
		public string CommentsOnSignup { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Terms and Conditions Acceptance Required")]
		public string TermsAndConditionsAcceptanceRequired { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Terms and Conditions URL")]
		public string TermsAndConditionsURL { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Select Signup View")]
		public string SelectSignupView { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_CounterSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Create AR Account")]
		public string CreateARAccount { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Default Payment Precedence")]
		public string DefaultPaymentPrecedence { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Default Billing Group")]
		public string DefaultBillingGroup { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Require Credit Card")]
		public string RequireCreditCard { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_RouteSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Create AR Account")]
		public string CreateARAccount { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Default Payment Precedence")]
		public string DefaultPaymentPrecedence { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Default Billing Group")]
		public string DefaultBillingGroup { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Require Credit Card")]
		public string RequireCreditCard { get; set; }
	}

	/// <summary>
	/// SPOT API GetSettings object
	/// </summary>
	public class GetSettingsReturnObject_RequestVisitsSetting
	{
		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow En - Route Requests")]
		public string AllowEnRouteRequests { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Route Customers Only")]
		public string AllowRouteCustomersOnly { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Same Day")]
		public string AllowSameDay { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Allow Same Day Cutoff")]
		public string AllowSameDayCutoff { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Days for Delivery - Normal")]
		public string DaysforDeliveryNormal { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Disable Delivery Options")]
		public string DisableDeliveryOptions { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Enable Rush Delivery")]
		public string EnableRushDelivery { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Days to Evaluate")]
		public string DaysToEvaluate { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Mapping Country Code")]
		public string MappingCountryCode { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Maximum Number of Entries")]
		public string MaximumNumberofEntries { get; set; }

		/// <summary>
		/// SPOT API GetSettings property
		/// </summary>
		[JsonProperty("Valid Visit Days")]
		public string ValidVisitDays { get; set; }
	}
}
