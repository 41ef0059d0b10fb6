/*
 * SQLite-net entity classes that cache settings groups locally. The signup setting row points to
 * one counter setting and one route setting through nullable foreign-key ids. Its one-to-one
 * relationships with CascadeInsert make inserting the parent with its children write those child
 * rows too. The visit-request setting stands alone, and all setting values, flag-like ones
 * included, are stored as strings.
 */
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    /// <summary>
    /// Preserve with AllMembers keeps every property through linking, since the ORM reaches them by
    /// reflection.
    /// </summary>
    [Preserve(AllMembers = true)]
    public class CachedGetSettings_SignupSetting
    {
        /// <summary>
        /// A null Id on insert lets the database assign the auto-increment key.
        /// </summary>
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string BypassWebRequests { get; set; }

        /// <summary>
        /// "CounterId" names the foreign-key property below. CascadeInsert makes an
        /// insert-with-children also insert Counter and store its key in CounterId.
        /// </summary>
        [OneToOne("CounterId", CascadeOperations = CascadeOperation.CascadeInsert)] // Create cascading relationship
        public CachedGetSettings_CounterSetting Counter { get; set; }

        [ForeignKey(typeof(CachedGetSettings_CounterSetting))] //Specify the foreign key
        public int? CounterId { get; set; }


        public string DefaultRouteName { get; set; }

        public string DefaultStore { get; set; }

        public string DefaultStoreId { get; set; }

        public string MenuSynonym { get; set; }

        public string PromptforCreditCard { get; set; }



        /// <summary>
        /// Same pattern for Route, with its key held in RouteId.
        /// </summary>
        [OneToOne("RouteId", CascadeOperations = CascadeOperation.CascadeInsert)] // Create cascading relationship
        public CachedGetSettings_RouteSetting Route { get; set; }

        [ForeignKey(typeof(CachedGetSettings_RouteSetting))] //Specify the foreign key
        public int? RouteId { get; set; }


        public string EnforceManualRouteAssignment { get; set; }

        public string FailedAutomaticRouteAssignment { get; set; }

        public string FailedAutomaticRouteAssignmentMessage { get; set; }

        public string SendCustomerEmail { get; set; }

        public string SendManagerEmail { get; set; }

        public string SubmittedMessage { get; set; }

        public string AllowLockerDelivery { get; set; }

        public string AllowPromoCode { get; set; }

        public string CommentsOnSignup { get; set; }

        public string TermsAndConditionsAcceptanceRequired { get; set; }

        public string TermsAndConditionsURL { get; set; }

        public string SelectSignupView { get; set; }

    }


    /// <summary>
    /// Counter and route settings have identical columns but are separate types, so they are kept
    /// in separate tables.
    /// </summary>
    [Preserve(AllMembers = true)]
    public class CachedGetSettings_CounterSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string CreateARAccount { get; set; }

        public string DefaultPaymentPrecedence { get; set; }

        public string DefaultBillingGroup { get; set; }

        public string RequireCreditCard { get; set; }

    }


    [Preserve(AllMembers = true)]
    public class CachedGetSettings_RouteSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string CreateARAccount { get; set; }

        public string DefaultPaymentPrecedence { get; set; }

        public string DefaultBillingGroup { get; set; }

        public string RequireCreditCard { get; set; }

    }


    /// <summary>
    /// Has no relationships, so each row is saved on its own.
    /// </summary>
    [Preserve(AllMembers = true)]
    public class CachedGetSettings_RequestVisitsSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string AllowEnRouteRequests { get; set; }

        public string AllowRouteCustomersOnly { get; set; }

        public string AllowSameDay { get; set; }

        public string AllowSameDayCutoff { get; set; }

        public string DaysforDeliveryNormal { get; set; }

        public string DisableDeliveryOptions { get; set; }

        public string EnableRushDelivery { get; set; }

        public string DaystoEvaluate { get; set; }

        public string MappingCountryCode { get; set; }

        public string MaximumNumberofEntries { get; set; }

        public string ValidVisitDays { get; set; }

    }

}
