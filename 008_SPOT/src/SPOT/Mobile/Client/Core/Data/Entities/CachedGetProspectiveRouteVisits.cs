using System.Collections.Generic;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetProspectiveRouteVisits
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string ErrorMessage { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetProspectiveRouteVisits_RouteVisit> PickupVisits { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetProspectiveRouteVisits_RouteVisit> DeliveryVisits { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetProspectiveRouteVisits_PickupDeliveryAssociation> PickupDeliveryAssociationList { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetProspectiveRouteVisits_RouteVisit
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetProspectiveRouteVisits))]
        public int CachedGetProspectiveRouteVisitsId { get; set; }

        public int Ordinal { get; set; }
        public string RouteID { get; set; }
        public string RouteName { get; set; }
        public string StoreID { get; set; }
        public bool CustomerIsInRoute { get; set; }
        public bool ServiceIsSuspended { get; set; }
        public bool RouteIsInSession { get; set; }
        public string RouteSessionID { get; set; }
        public bool CustomerIsScheduled { get; set; }
        public string ScheduledVisitID { get; set; }
        public bool DriverIsDefault { get; set; }
        public string DriverName { get; set; }
        public string DriverPhone { get; set; }
        public string DriverEmailAddress { get; set; }
        public int InsertAsStopNumber { get; set; }
        public string TimeRange { get; set; }
        public string ETAStart { get; set; }
        public int ETADuration { get; set; }
        public int ETAOffset { get; set; }
        public int DetourTime { get; set; }
        public int DetourDistance { get; set; }
        public decimal ServiceFee { get; set; }
        public string ServiceFeeAdjName { get; set; }

        [OneToOne(CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetProspectiveRouteVisits_Address Address { get; set; }

        [OneToOne(CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetProspectiveRouteVisits_GeoLocation Location { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetProspectiveRouteVisits_PickupDeliveryAssociation
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetProspectiveRouteVisits))]
        public int CachedGetProspectiveRouteVisitsId { get; set; }

        public int PickupVisitOrdinal { get; set; }

        [OneToMany(CascadeOperations = CascadeOperation.CascadeInsert)]
        public List<CachedGetProspectiveRouteVisits_DeliveryEntry> DeliveryList { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetProspectiveRouteVisits_DeliveryEntry
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetProspectiveRouteVisits_PickupDeliveryAssociation))]
        public int CachedGetProspectiveRouteVisits_PickupDeliveryAssociationId { get; set; }

        public int DeliveryVisitOrdinal { get; set; }
        public bool IsRush { get; set; }
        public decimal RushSurcharge { get; set; }
        public string RushSurchargeAdjName { get; set; }
        public string RushCaption { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetProspectiveRouteVisits_Address
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetProspectiveRouteVisits_RouteVisit))]
        public int CachedGetProspectiveRouteVisits_RouteVisitId { get; set; }

        public int AddressTypeID { get; set; }
        public string Addressee { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string PostalCodeMask { get; set; }
        public bool IsValid { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetProspectiveRouteVisits_GeoLocation
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        [ForeignKey(typeof(CachedGetProspectiveRouteVisits_RouteVisit))]
        public int CachedGetProspectiveRouteVisits_RouteVisitId { get; set; }

        public double Latitude { get; set; }
        public double Longitude { get; set; }
        public bool IsValid { get; set; }
    }
}
