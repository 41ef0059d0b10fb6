using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedAddress
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Addressee { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string PostalCodeMask { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetLockerBank_Address : CachedAddress
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetLockerBanksItem_Address : CachedAddress
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetLockerOrders_Address : CachedAddress
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetReadyOrdersSummary_Address : CachedAddress
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetCustomer_CustomerRouteInfo
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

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
}
