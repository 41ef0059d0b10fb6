using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    /// <summary>
    /// ReturnObject of CustomerDetail and CustomerDetailNoBarcodes.
    /// </summary>
    public class GetCustomerReturnObject : ISPOTAPIReturnObject
    {
        public Guid AccountNodeID { get; set; }
        public string AccountType { get; set; }
        public string StoreName { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public DateTime? Birthdate { get; set; }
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
        public Guid RouteID { get; set; }
        public string RouteName { get; set; }
        public string RequestState { get; set; }
        public string SignupDate { get; set; }
        public string StatementDestination { get; set; }
        public string Title { get; set; }
        public bool UseRouteRules { get; set; }
        public bool VIPFlag { get; set; }
        public string PriceTable { get; set; }
        public string PriceLevel { get; set; }
        public GetCustomerReturnObject_Address BillingAddress { get; set; }
        public GetCustomerReturnObject_GeoLocation BillingGeoLocation { get; set; }
        public GetCustomerReturnObject_Address DeliveryAddress { get; set; }
        public GetCustomerReturnObject_GeoLocation DeliveryGeoLocation { get; set; }
        public GetCustomerReturnObject_Address PrimaryAddress { get; set; }
        public GetCustomerReturnObject_GeoLocation PrimaryGeoLocation { get; set; }
        public List<GetCustomerReturnObject_Phone> Phones { get; set; }
        public List<GetCustomerReturnObject_CreditCard> CreditCards { get; set; }
        public List<GetCustomerReturnObject_CustomField> CustomFields { get; set; }
        public List<GetCustomerReturnObject_Notification> Notifications { get; set; }
        public GetCustomerReturnObject_CustomerRouteInfo CustomerRouteInfo { get; set; }
        public List<GetCustomerReturnObject_Preference> Preferences { get; set; }
        public int InProcessOrderCount { get; set; }
        public int ReadyOrderCount { get; set; }
    }

    public class GetCustomerReturnObject_Address
    {
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Addressee { get; set; }
        public string City { get; set; }
        public string PostalCodeMask { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
    }

    public class GetCustomerReturnObject_GeoLocation
    {
        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }

    public class GetCustomerReturnObject_Phone
    {
        public string Extension { get; set; }
        public string Number { get; set; }
        public string PhoneMask { get; set; }
        public string PhoneType { get; set; }
    }

    public class GetCustomerReturnObject_CreditCard
    {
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

    public class GetCustomerReturnObject_CustomField
    {
        public string FieldName { get; set; }
        public string FieldValue { get; set; }
    }

    public class GetCustomerReturnObject_Notification
    {
        public string NotificationMethodName { get; set; }
        public string NotificationMethodDescription { get; set; }
        public string NotificationTypeName { get; set; }
        public string NotificationTypeDescription { get; set; }
        public bool NotificationValue { get; set; }
    }

    public class GetCustomerReturnObject_Preference
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }

    public class GetCustomerReturnObject_CustomerRouteInfo
    {
        public int? PickupType { get; set; }
        public int? DeliveryType { get; set; }
        public int? SundayVisitType { get; set; }
        public int? MondayVisitType { get; set; }
        public int? TuesdayVisitType { get; set; }
        public int? WednesdayVisitType { get; set; }
        public int? ThursdayVisitType { get; set; }
        public int? FridayVisitType { get; set; }
        public int? SaturdayVisitType { get; set; }
        public int? PickupAddressType { get; set; }
        public string PickupLocation { get; set; }
        public string PickupInstructions { get; set; }
        public string PickupAdditionalInfo { get; set; }
        public int? DeliveryAddressType { get; set; }
        public string DeliveryLocation { get; set; }
        public string DeliveryInstructions { get; set; }
        public string DeliveryAdditionalInfo { get; set; }
        public string PickupAddress1 { get; set; }
        public string PickupAddress2 { get; set; }
        public string PickupCity { get; set; }
        public string PickupState { get; set; }
        public string PickupPostalCode { get; set; }
        public string PickupPostalCodeMask { get; set; }
        public string DeliveryAddress1 { get; set; }
        public string DeliveryAddress2 { get; set; }
        public string DeliveryCity { get; set; }
        public string DeliveryState { get; set; }
        public string DeliveryPostalCode { get; set; }
        public string DeliveryPostalCodeMask { get; set; }
    }

    public class SaveCustomerArgs_Address
    {
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Addressee { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
    }

    public class SaveCustomerArgs_CreditCardsToSaveItem
    {
        public string Number { get; set; }
        public string Expiration { get; set; }
        public string PostCode { get; set; }
        public string Token { get; set; }
        public bool SetPrimary { get; set; }
    }

    public class SaveCustomerArgs_CustomerRouteInfo : GetCustomerReturnObject_CustomerRouteInfo
    {
    }

    public class SaveRouteVisitRequestArgs_Address : SaveCustomerArgs_Address
    {
    }

    public class SaveRouteDeliveryRequestArgs_Address : SaveCustomerArgs_Address
    {
    }

    public class GetCreditCardSettingsReturnObject : ISPOTAPIReturnObject
    {
        public string ProcessorName { get; set; }
        public string URL { get; set; }
        public string Port { get; set; }
        public string AccountID { get; set; }
        public string MerchantID { get; set; }
        public string TerminalID { get; set; }
        public string[] CardTypesAllowed { get; set; }
        public bool NotifyTokenExpiration { get; set; }
    }

    public class CheckEmailArgs
    {
        public string EmailAddress { get; set; }
    }

    public class ChangePasswordArgs
    {
        public string OldPassword { get; set; }
        public string NewPassword { get; set; }
    }

    public class FinishPasswordReminderArgs
    {
        public string RememberKey { get; set; }
        public string NewPassword { get; set; }
    }

    public class GenerateMobileLoginCodeParams
    {
        public string PhoneNumber { get; set; }
    }

    public class GenerateMobileLoginCodeReturnObject : ISPOTAPIReturnObject
    {
        public bool Success { get; set; }
        public string Message { get; set; }
    }

    public class CustomerLookupSummary
    {
        public Guid CustomerID { get; set; }
        public string CustomerKey { get; set; }
        public string Name { get; set; }
        public string EmailAddress { get; set; }
        public string StoreName { get; set; }
    }

    public class CheckPaymentStatusParams
    {
        public decimal Amount { get; set; }
    }

    public class CustomerPaymentStatus : ISPOTAPIReturnObject
    {
        public bool AmountWillClear { get; set; }
        public List<CustomerPaymentType> PaymentTypes { get; set; } = new List<CustomerPaymentType>();
    }

    public class CustomerPaymentType
    {
        public string PaymentType { get; set; }
        public decimal AvailableAmount { get; set; }
    }

    public class CustomerPaymentData
    {
        public Guid InvoiceID { get; set; }
        public decimal Amount { get; set; }
        public string PaymentType { get; set; }
    }

    public class ConvertToDeliveryArgs
    {
        public Guid RouteID { get; set; }
        public int PickupType { get; set; }
        public int DeliveryType { get; set; }
    }

    public class CreateReferralRequestArgs
    {
        public string EmailAddress { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string ReferralCode { get; set; }
        public bool SendEmail { get; set; }
    }

    public class SaveCancellationRequestArgs
    {
        public string Reason { get; set; }
        public string Comments { get; set; }
    }
}
