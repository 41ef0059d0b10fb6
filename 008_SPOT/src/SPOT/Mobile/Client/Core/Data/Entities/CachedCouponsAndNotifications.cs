using System;
using System.Collections.Generic;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetRedeemedCouponsItem : CachedGetCouponsItem
    {
    }

    [Preserve(AllMembers = true)]
    public class CachedGetCouponImage
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        [Indexed]
        public Guid CouponInstanceID { get; set; }
        public string ImageBase64 { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetNotificationsItem
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public Guid TypeID { get; set; }
        public string Name { get; set; }
        public string Abbreviation { get; set; }
        public string Description { get; set; }
        public Guid MethodID { get; set; }
        public string MethodName { get; set; }
        public string MethodAbbreviation { get; set; }
        public string MethodDescription { get; set; }
        public bool DefaultValue { get; set; }
        public bool DisplayOnWeb { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetNotificationsV2
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public string _Version { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetNotificationsV2_NotificationMethod> NotificationMethods { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetNotificationsV2_NotificationType> NotificationTypes { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetNotificationsV2_NotificationMethod
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        [ForeignKey(typeof(CachedGetNotificationsV2))]
        public int _NotificationsId { get; set; }

        public Guid ID { get; set; }
        public string Name { get; set; }
        public string Abbreviation { get; set; }
        public string Description { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetNotificationsV2_NotificationType
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        [ForeignKey(typeof(CachedGetNotificationsV2))]
        public int _NotificationsId { get; set; }

        public string Name { get; set; }
        public string AllowedMethods { get; set; }
        public string DefaultMethods { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetPreferencesItem
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string Name { get; set; }
        public string Description { get; set; }
        public string Value { get; set; }
        public bool IsDefault { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetPriceTable
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string Department { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetPriceTable_Items> Items { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetPriceTable_Items
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetPriceTable))]
        public int CachedGetPriceTableId { get; set; }

        public string Item { get; set; }
        public decimal Price { get; set; }
        public decimal PriceA { get; set; }
        public decimal PriceB { get; set; }
        public decimal PriceC { get; set; }
        public decimal PriceD { get; set; }
        public decimal PriceE { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetRouteDeliveryZonesItem
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string DropStoreID { get; set; }
        public string DropStoreName { get; set; }
        public string MapFillColor { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetRouteDeliveryZonesItem_RouteCoords> RouteCoords { get; set; }

        public string RouteID { get; set; }
        public string RouteName { get; set; }
        public string RouteStoreID { get; set; }
        public string RouteStoreName { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetRouteDeliveryZonesItem_RouteCoords
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetRouteDeliveryZonesItem))]
        public int CachedGetRouteDeliveryZonesItemId { get; set; }

        public decimal Latitude { get; set; }
        public decimal Longitude { get; set; }
        public int Ordinal { get; set; }
    }
}
