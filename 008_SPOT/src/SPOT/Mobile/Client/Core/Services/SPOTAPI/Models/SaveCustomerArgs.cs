/*
 * Customer save request. It holds identity and login fields, up to four email addresses, billing,
 * delivery and primary addresses each paired with a geolocation, and lists of phones,
 * notifications, preferences, custom fields and cards. Route, locker, referral and terms data
 * complete it. The nested SaveCustomerArgs_* types give shape to several of the list and object
 * members. Nothing here checks that fields agree with one another, such as the top-level Latitude
 * and Longitude strings against the geolocation objects.
 */
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    /// <summary>
    /// All properties are independent and nullable or defaulted. The string CustomerID, Guid
    /// AccountNodeID and Guid RouteID are set separately, and an unset Guid stays Guid.Empty.
    /// </summary>
    public class SaveCustomerArgs
	{
		public string CustomerID { get; set; }
		public Guid AccountNodeID { get; set; }
		/// <summary>
		/// Unlike LoginArgs, where the auth provider is a string, here it is an object that also
		/// carries UserId and AuthToken.
		/// </summary>
		public SaveCustomerArgs_AuthProviderInfo AuthProvider { get; set; }
		public string AwardID { get; set; }
		public SaveCustomerArgs_Address BillingAddress { get; set; }
		public SaveCustomerArgs_GeoLocation BillingGeoLocation { get; set; }
		/// <summary>
		/// Nullable, so a save can omit the birthdate rather than send DateTime's default.
		/// </summary>
		public DateTime? Birthdate { get; set; }
		public string CleaningInstructions { get; set; }
		public List<SaveCustomerArgs_CustomFieldItem> CustomFields { get; set; }
		public SaveCustomerArgs_CustomerRouteInfo CustomerRouteInfo { get; set; }
		public SaveCustomerArgs_Address DeliveryAddress { get; set; }
		public SaveCustomerArgs_GeoLocation DeliveryGeoLocation { get; set; }
		public string EmailAddress { get; set; }
		public string EmailAddress2 { get; set; }
		public string EmailAddress3 { get; set; }
		public string EmailAddress4 { get; set; }                
		public string Password { get; set; }
		public string ReferralCode { get; set; }
		public string FirstName { get; set; }
		public string LastName { get; set; }
		public string Name { get; set; }
		/// <summary>
		/// Each notification item pairs a method and a type, each with a name and description, plus
		/// one on/off value.
		/// </summary>
		public List<SaveCustomerArgs_NotificationItem> Notifications { get; set; }        
		public List<SaveCustomerArgs_PhoneItem> Phones { get; set; }
		public List<SaveCustomerArgs_PreferencesItem> Preferences { get; set; }

		/// <summary>
		/// Read-only and fixed at 2 with no setter, so every instance reports the same value and
		/// callers cannot change it.
		/// </summary>
		public int CreditCardSaveMode { get => 2; }

        /// <summary>
        /// Cards to add travel in CreditCardsToSave, while existing cards and their changes travel
        /// in CreditCards as SaveCustomerArgs_CreditCard entries.
        /// </summary>
        public List<SaveCustomerArgs_CreditCardsToSaveItem> CreditCardsToSave { get; set; }
		public List<SaveCustomerArgs_CreditCard> CreditCards { get; set; }
		public SaveCustomerArgs_Address PrimaryAddress { get; set; }
		public SaveCustomerArgs_GeoLocation PrimaryGeoLocation { get; set; }
		public string ReferringCustomerKey { get; set; }
		public string ReferralSource { get; set; }
		public string ServiceType { get; set; }
		public string Locker { get; set; }
		public string LockerPIN { get; set; }
		public string BuildingName { get; set; }
		public Guid RouteID { get; set; }
		public string StatementDestination { get; set; }
		public string Title { get; set; }
		/// <summary>
		/// Nullable bool, so it has three states: true, false or unset.
		/// </summary>
		public bool? UseRouteRules { get; set; }
		/// <summary>
		/// Latitude and Longitude here are strings, separate from the double pairs in the
		/// SaveCustomerArgs_GeoLocation properties.
		/// </summary>
		public string Latitude { get; set; }
		public string Longitude { get; set; }
		public string SignupOrigin { get; set; }
		public bool AcceptTerms { get; set; }
		public bool AcceptTermsBypass { get; set; }
	}

	/// <summary>
	/// Coordinates as doubles; as a non-nullable type, an unset pair reads 0, 0.
	/// </summary>
	public class SaveCustomerArgs_GeoLocation
	{
		public double Latitude { get; set; }
		public double Longitude { get; set; }
	}

	public class SaveCustomerArgs_AuthProviderInfo
	{
		public string AuthProvider { get; set; }
		public string UserId { get; set; }
		public string AuthToken { get; set; }
	}

	public class SaveCustomerArgs_CustomFieldItem
	{
		public string FieldName { get; set; }
		public string FieldValue { get; set; }
	}

	public class SaveCustomerArgs_NotificationItem
	{
		public string NotificationMethodName { get; set; }
		public string NotificationMethodDescription { get; set; }
		public string NotificationTypeName { get; set; }
		public string NotificationTypeDescription { get; set; }
		public bool NotificationValue { get; set; }
	}

	/// <summary>
	/// Each phone entry holds its number, extension, type and a mask string, all as text.
	/// </summary>
	public class SaveCustomerArgs_PhoneItem
	{
		public string Extension { get; set; }
		public string Number { get; set; }
		public string PhoneType { get; set; }
		public string PhoneMask { get; set; }
	}

	public class SaveCustomerArgs_PreferencesItem
	{
		public string Name { get; set; }
		public string Value { get; set; }
	}

	/// <summary>
	/// Describes an existing stored card entry. SetPrimary and MarkDeleted are per-card change
	/// flags, and the expiration appears both raw and formatted, both as strings.
	/// </summary>
	public class SaveCustomerArgs_CreditCard
	{
		public string CardId { get; set; }

		public string CardInfo { get; set; }

		public string CardExpiration { get; set; }

		public string FormattedCardExpiration { get; set; }

		public string CardUsage { get; set; }

		public bool CardDisabled { get; set; }

		public int CardOrdinal { get; set; }

		public bool CardIsToken { get; set; }

		public bool SetPrimary { get; set; }

		public bool MarkDeleted { get; set; }
	}
}
