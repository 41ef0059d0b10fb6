/*
 * Maps one cached customer record onto SQLite tables through sqlite-net and SQLiteNetExtensions.
 * Scalar fields become columns of the customer table. The addresses, geolocations and route info
 * are rows of their own tables, linked by foreign key columns on the customer. Phones, cards,
 * custom fields, notifications and preferences are child rows that point back to the customer.
 * Every relation is marked CascadeInsert, so a recursive insert with children writes the whole
 * graph, and each child gets its SQLite-assigned key before its owner records it.
 */
using System.Collections.Generic;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    /// <summary>
    /// Keeps every member through the Xamarin linker, since sqlite-net discovers columns by
    /// reflection and a removed property would lose its column.
    /// </summary>
    [Preserve(AllMembers = true)]
    public class CachedGetCustomer
    {
        /// <summary>
        /// The key always reads 0 and discards writes, so the table holds at most one customer.
        /// Every child row's CachedGetCustomerId ends up 0, and a second plain insert collides with
        /// the existing row unless a replace-style insert is used.
        /// </summary>
        [PrimaryKey]
        public int Id { get => 0; set { } }

        public string AccountNodeID { get; set; }
        public string AccountType { get; set; }
        public string StoreName { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Birthdate { get; set; }
        public decimal CashCreditBalance { get; set; }
        public string CleaningInstructions { get; set; }
        public string CustomerID { get; set; }
        public string CustomerKey { get; set; }
        public string CustomerKeyBarcode { get; set; }
        public bool DisableMarketing { get; set; }
        public string EmailAddress { get; set; }
        public string EmailAddress2 { get; set; }
        public string EmailAddress3 { get; set; }
        public string EmailAddress4 { get; set; }
        public decimal? FBGoal { get; set; }
        public decimal FBPoints { get; set; }
        public string FBProgramName { get; set; }
        public string FBProgramType { get; set; }
        public bool IsAR { get; set; }
        public decimal ARBalance { get; set; }
        public decimal ARBilledCurrent { get; set; }
        public decimal ARBilled30 { get; set; }
        public decimal ARBilled60 { get; set; }
        public decimal ARBilled90 { get; set; }
        public string Locker { get; set; }
        public string LockerPIN { get; set; }
        public string BuildingName { get; set; }
        public string MobileInvitationCode { get; set; }
        public string Name { get; set; }
        public int PendingTransactions { get; set; }
        public string ReferralCode { get; set; }
        public string ReferralSource { get; set; }
        public string RouteDays { get; set; }
        public string RouteID { get; set; }
        public string RouteName { get; set; }
        public string RequestState { get; set; }
        public string SignupDate { get; set; }
        public string StatementDestination { get; set; }
        public string Title { get; set; }
        public bool UseRouteRules { get; set; }
        public bool VIPFlag { get; set; }
        public string PriceTable { get; set; }
        public string PriceLevel { get; set; }

        /// <summary>
        /// The relation names BillingAddressId as its key column. After the cascade insert stores
        /// the address, the address's generated Id is copied into that column, and a read with
        /// children loads the address back by that value.
        /// </summary>
        [OneToOne(nameof(BillingAddressId), CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetCustomer_Address BillingAddress { get; set; }

        /// <summary>
        /// Billing, delivery and primary addresses all point at the same address table, so they are
        /// rows of one table told apart only by which of these columns holds their Id. The column
        /// is null when that address is absent.
        /// </summary>
        [ForeignKey(typeof(CachedGetCustomer_Address))]
        public int? BillingAddressId { get; set; }

        [OneToOne(nameof(BillingGeoLocationId), CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetCustomer_GeoLocation BillingGeoLocation { get; set; }

        /// <summary>
        /// The three geolocations share one table in the same way the addresses do, each found
        /// through its own nullable Id column on the customer.
        /// </summary>
        [ForeignKey(typeof(CachedGetCustomer_GeoLocation))]
        public int? BillingGeoLocationId { get; set; }

        [OneToOne(nameof(DeliveryAddressId), CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetCustomer_Address DeliveryAddress { get; set; }

        [ForeignKey(typeof(CachedGetCustomer_Address))]
        public int? DeliveryAddressId { get; set; }

        [OneToOne(nameof(DeliveryGeoLocationId), CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetCustomer_GeoLocation DeliveryGeoLocation { get; set; }

        [ForeignKey(typeof(CachedGetCustomer_GeoLocation))]
        public int? DeliveryGeoLocationId { get; set; }

        [OneToOne(nameof(PrimaryAddressId), CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetCustomer_Address PrimaryAddress { get; set; }

        [ForeignKey(typeof(CachedGetCustomer_Address))]
        public int? PrimaryAddressId { get; set; }

        [OneToOne(nameof(PrimaryGeoLocationId), CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetCustomer_GeoLocation PrimaryGeoLocation { get; set; }

        [ForeignKey(typeof(CachedGetCustomer_GeoLocation))]
        public int? PrimaryGeoLocationId { get; set; }

        /// <summary>
        /// No key column is named here, so the relation is matched through the ForeignKey on
        /// CachedGetCustomer_Phone that is typed to CachedGetCustomer. A cascade insert fills that
        /// key with the customer's key, 0.
        /// </summary>
        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetCustomer_Phone> Phones { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetCustomer_CreditCard> CreditCards { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetCustomer_CustomField> CustomFields { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetCustomer_Notification> Notifications { get; set; }

        [OneToOne(nameof(CustomerRouteInfoId), CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetCustomer_CustomerRouteInfo CustomerRouteInfo { get; set; }

        [ForeignKey(typeof(CachedGetCustomer_CustomerRouteInfo))]
        public int? CustomerRouteInfoId { get; set; }

        /// <summary>
        /// Like every relation in this class, this one is marked only CascadeInsert. Deleting the
        /// customer does not cascade to these preference rows or to the other child tables.
        /// </summary>
        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetCustomer_Preference> Preferences { get; set; }

        /// <summary>
        /// These two counts are plain integer columns stored with the customer row and are not
        /// derived from any table here. Each is 0 when not set.
        /// </summary>
        public int InProcessOrderCount { get; set; }

        public int ReadyOrderCount { get; set; }


    }

    /// <summary>
    /// One table serves all three address relations on the customer. The nullable autoincrement Id
    /// is null on a new object, so SQLite assigns it on insert and the customer then stores it in
    /// the matching column.
    /// </summary>
    public class CachedGetCustomer_Address
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Addressee { get; set; }
        public string City { get; set; }
        public string PostalCodeMask { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
    }

    /// <summary>
    /// Follows the address pattern, holding one coordinate pair for a billing, delivery or primary
    /// location.
    /// </summary>
    public class CachedGetCustomer_GeoLocation
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }

    /// <summary>
    /// Holds one phone per row. The customer's Phones relation finds these rows through this
    /// foreign key, which is 0 after a cascade insert because the customer key is fixed.
    /// </summary>
    public class CachedGetCustomer_Phone
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetCustomer))]
        public int CachedGetCustomerId { get; set; }

        public string Extension { get; set; }
        public string Number { get; set; }
        public string PhoneMask { get; set; }
        public string PhoneType { get; set; }
    }

    /// <summary>
    /// Card rows are tied to the customer the same way phones are. CardId is only a data column,
    /// while Id is the table key.
    /// </summary>
    public class CachedGetCustomer_CreditCard
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetCustomer))]
        public int CachedGetCustomerId { get; set; }

        public string CardId { get; set; }
        public bool CardDisabled { get; set; }
        public string CardExpiration { get; set; }
        public string CardInfo { get; set; }
        public string CardUsage { get; set; }
        public int CardOrdinal { get; set; }
        public bool MarkDeleted { get; set; }
        public bool SetPrimary { get; set; }
        public bool CardIsToken { get; set; }
        public string FormattedCardExpiration { get; set; }
    }

    /// <summary>
    /// Each custom field is a name and value pair in its own row, linked to the customer through
    /// the foreign key.
    /// </summary>
    public class CachedGetCustomer_CustomField
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetCustomer))]
        public int CachedGetCustomerId { get; set; }

        public string FieldName { get; set; }
        public string FieldValue { get; set; }
    }

    /// <summary>
    /// Each notification setting is one row holding its method, type and on/off value, linked to
    /// the customer through the foreign key.
    /// </summary>
    public class CachedGetCustomer_Notification
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetCustomer))]
        public int CachedGetCustomerId { get; set; }

        public string NotificationMethodName { get; set; }
        public string NotificationMethodDescription { get; set; }
        public string NotificationTypeName { get; set; }
        public string NotificationTypeDescription { get; set; }
        public bool NotificationValue { get; set; }
    }

    /// <summary>
    /// Each preference is a name and value pair in its own row, linked to the customer through the
    /// foreign key.
    /// </summary>
    public class CachedGetCustomer_Preference
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetCustomer))]
        public int CachedGetCustomerId { get; set; }


        public string Name { get; set; }
        public string Value { get; set; }
    }
}
