/*
 * Holds the prospective route visits response and picks default visits from it. The response lists
 * candidate pickup visits, candidate delivery visits, and associations that say which delivery
 * entries go with each pickup, all linked by integer Ordinals. GetDefaultPickupVisit ranks pickup
 * visits by schedule, route, session and suspension state and returns the chosen Ordinal.
 * GetDefaultDeliveryVisit takes a pickup Ordinal, finds its association and ranks that
 * association's delivery entries by suspension, schedule, route and rush. Both return -1 when
 * there is no candidate at all.
 */
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetProspectiveRouteVisitsReturnObject : ISPOTAPIReturnObject
    {
        public string ErrorMessage { get; set; }

        public List<GetProspectiveRouteVisitsReturnObject_RouteVisit> PickupVisits { get; set; }

        public List<GetProspectiveRouteVisitsReturnObject_RouteVisit> DeliveryVisits { get; set; }

        public List<GetProspectiveRouteVisitsReturnObject_PickupDeliveryAssociation> PickupDeliveryAssociationList { get; set; }

        /// <summary>
        /// Puts each pickup visit into one category and keeps, for each category, the Ordinal of
        /// the first visit in list order. A visit that is not suspended counts as On Route if
        /// scheduled. Otherwise it counts as In Route or Off Route according to CustomerIsInRoute,
        /// and also as On Session when its route is in session. The first filled category in the
        /// priority order below wins. Example: visit 0 suspended, visit 1 in route off session,
        /// visit 2 in route on session gives InRoute 1, InRouteOnSession 2 and Suspended 0, so it
        /// returns 2. The values returned are Ordinals, not list positions.
        /// </summary>
        public int GetDefaultPickupVisit()
        {
            // A value of -1 marks a category as not found yet. A recorded Ordinal counts only if
            // it is zero or more.
            var foundOnRouteIndex = -1;
            var foundInRouteOnSessionIndex = -1;
            var foundInRouteIndex = -1;
            var foundOffRouteOnSessionIndex = -1;
            var foundOffRouteIndex = -1;
            var foundSuspendedIndex = -1;
            // Stays -1 for a null or empty list. Once a visit exists it becomes 0, which is
            // returned only if no category recorded a non-negative Ordinal.
            var result = -1;
            if (PickupVisits != null)
            {
                if (PickupVisits.Count > 0)
                {
                    result = 0;
                    foreach (var pickupVisit in PickupVisits)
                    {
                        if (!pickupVisit.ServiceIsSuspended)
                        {
                            // Being scheduled wins over route membership: a scheduled visit never
                            // fills the In Route or Off Route slots, even when CustomerIsInRoute
                            // is true.
                            if (pickupVisit.CustomerIsScheduled)
                            {
                                if (foundOnRouteIndex < 0)  // first On Route
                                {
                                    foundOnRouteIndex = pickupVisit.Ordinal;
                                }
                            }
                            else  // not scheduled
                            {
                                if (pickupVisit.CustomerIsInRoute)
                                {
                                    if (pickupVisit.RouteIsInSession)
                                    {
                                        if (foundInRouteOnSessionIndex < 0)  // first In Route On Session
                                        {
                                            foundInRouteOnSessionIndex = pickupVisit.Ordinal;
                                        }
                                    }
                                    // This slot is filled whether or not the route is in session,
                                    // so it may hold an earlier visit than the On Session slot.
                                    // The priority order checks On Session first.
                                    if (foundInRouteIndex < 0)  // first In Route
                                    {
                                        foundInRouteIndex = pickupVisit.Ordinal;
                                    }
                                }
                                else  // not in route
                                {
                                    if (pickupVisit.RouteIsInSession)
                                    {
                                        if (foundOffRouteOnSessionIndex < 0)  // first Off Route On Session
                                        {
                                            foundOffRouteOnSessionIndex = pickupVisit.Ordinal;
                                        }
                                    }
                                    if (foundOffRouteIndex < 0)  // first off Route
                                    {
                                        foundOffRouteIndex = pickupVisit.Ordinal;
                                    }
                                }
                            }
                        }
                        else // suspended service
                        {
                            if (foundSuspendedIndex < 0)  // first suspended
                            {
                                foundSuspendedIndex = pickupVisit.Ordinal;
                            }
                        }
                    }
                }
            }
            // priority order: OnRoute, InRouteOnSession, InRoute, OffRouteOnSession, OffRoute, Suspended, default
            if (foundOnRouteIndex >= 0)
            {
                result = foundOnRouteIndex;
            }
            else if (foundInRouteOnSessionIndex >= 0)
            {
                result = foundInRouteOnSessionIndex;
            }
            else if (foundInRouteIndex >= 0)
            {
                result = foundInRouteIndex;
            }
            else if (foundOffRouteOnSessionIndex >= 0)
            {
                result = foundOffRouteOnSessionIndex;
            }
            else if (foundOffRouteIndex >= 0)
            {
                result = foundOffRouteIndex;
            }
            else if (foundSuspendedIndex >= 0)
            {
                result = foundSuspendedIndex;
            }
            return result;
        }

        /// <summary>
        /// Finds each association whose PickupVisitOrdinal matches and scans its DeliveryList in
        /// passes that relax step by step. Each pass stops at the first entry that meets its test.
        /// The tests run in this order: not suspended, scheduled and not rush; not suspended, in
        /// route and not rush; not suspended and not rush; not suspended and scheduled; not
        /// suspended and in route; not suspended and not rush; not suspended; and finally any
        /// entry. Suspension, scheduling and route membership come from the delivery visit, while
        /// IsRush comes from the entry. Returns -1 if no association matches or the matching lists
        /// are empty.
        /// </summary>
        public int GetDefaultDeliveryVisit(int pickupVisitOrdinal)
        {
            // The result also serves as the done flag. Once it is zero or more, every later pass
            // and every later matching association is skipped, so the first association that
            // yields a visit decides.
            int result = -1;

            // PickupDeliveryAssociationList and DeliveryVisits are not null-checked here, so both
            // must be set before this is called.
            foreach (var entry in PickupDeliveryAssociationList)
            {
                if (entry.PickupVisitOrdinal == pickupVisitOrdinal)
                {
                    // Exclude Suspended Service and Rush:  On Route
                    if (result < 0)
                    {
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            // DeliveryVisitOrdinal is used as a position in DeliveryVisits, so
                            // each delivery visit's Ordinal must equal its index in the list. An
                            // ordinal outside the list throws ArgumentOutOfRangeException.
                            var deliveryVisit = DeliveryVisits[deliveryEntry.DeliveryVisitOrdinal];
                            if (!deliveryVisit.ServiceIsSuspended && deliveryVisit.CustomerIsScheduled && !deliveryEntry.IsRush)
                            {
                                result = deliveryEntry.DeliveryVisitOrdinal;
                                break;
                            }
                        }
                    }
                    if (result < 0)
                    {
                        // Exclude Suspended Service and Rush:  In Route
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            var deliveryVisit = DeliveryVisits[deliveryEntry.DeliveryVisitOrdinal];
                            // Example: take entry 3 (rush, scheduled) and entry 1 (not rush, in
                            // route, not scheduled), neither suspended. Both fail the first pass,
                            // because 3 is rush and 1 is not scheduled. This pass then returns 1,
                            // so a non-rush in-route visit beats a rush scheduled one.
                            if (!deliveryVisit.ServiceIsSuspended && deliveryVisit.CustomerIsInRoute && !deliveryEntry.IsRush)
                            {
                                result = deliveryEntry.DeliveryVisitOrdinal;
                                break;
                            }
                        }
                    }
                    if (result < 0)
                    {
                        // Exclude Suspended Service and Rush
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            var deliveryVisit = DeliveryVisits[deliveryEntry.DeliveryVisitOrdinal];
                            if (!deliveryVisit.ServiceIsSuspended && !deliveryEntry.IsRush)
                            {
                                result = deliveryEntry.DeliveryVisitOrdinal;
                                break;
                            }
                        }
                    }
                    // From this pass on, rush entries are allowed again, still preferring
                    // scheduled visits and then in-route visits.
                    if (result < 0)
                    {
                        // Exclude Suspended Service:  On Route
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            var deliveryVisit = DeliveryVisits[deliveryEntry.DeliveryVisitOrdinal];
                            if (!deliveryVisit.ServiceIsSuspended && deliveryVisit.CustomerIsScheduled)
                            {
                                result = deliveryEntry.DeliveryVisitOrdinal;
                                break;
                            }
                        }
                    }
                    if (result < 0)
                    {
                        // Exclude Suspended Service:  In Route
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            var deliveryVisit = DeliveryVisits[deliveryEntry.DeliveryVisitOrdinal];
                            if (!deliveryVisit.ServiceIsSuspended && deliveryVisit.CustomerIsInRoute)
                            {
                                result = deliveryEntry.DeliveryVisitOrdinal;
                                break;
                            }
                        }
                    }
                    if (result < 0)
                    {
                        // Exclude Suspended Service and Rush
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            var deliveryVisit = DeliveryVisits[deliveryEntry.DeliveryVisitOrdinal];
                            if (!deliveryVisit.ServiceIsSuspended && !deliveryEntry.IsRush)
                            {
                                result = deliveryEntry.DeliveryVisitOrdinal;
                                break;
                            }
                        }
                    }
                    // The last filtered pass accepts any visit whose service is not suspended,
                    // rush or not.
                    if (result < 0)
                    {
                        // Exclude Suspended Service
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            var deliveryVisit = DeliveryVisits[deliveryEntry.DeliveryVisitOrdinal];
                            if (!deliveryVisit.ServiceIsSuspended)
                            {
                                result = deliveryEntry.DeliveryVisitOrdinal;
                                break;
                            }
                        }
                    }
                    // Reached only when every entry's visit is suspended, since any other entry
                    // would have passed the previous test. An empty list leaves the result at -1.
                    if (result < 0)
                    {
                        // if no delivery visit was selected based on priority, then use the first delivery visit in the list for this PV
                        foreach (var deliveryEntry in entry.DeliveryList)
                        {
                            result = deliveryEntry.DeliveryVisitOrdinal;
                            break;
                        }
                    }
                }
            }

            return result;
        }
    }

    /// <summary>
    /// One candidate visit with its route, session, driver, ETA, detour, fee, address and location
    /// data. Between them, the two default methods read only Ordinal and the flags
    /// ServiceIsSuspended, CustomerIsScheduled, CustomerIsInRoute and RouteIsInSession.
    /// </summary>
    public class GetProspectiveRouteVisitsReturnObject_RouteVisit
    {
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

        public GetProspectiveRouteVisitsReturnObject_Address Address { get; set; }

        public GetProspectiveRouteVisitsReturnObject_GeoLocation Location { get; set; }
    }

    /// <summary>
    /// Links one pickup Ordinal to its delivery entries. The order of the entries breaks ties
    /// within each pass of GetDefaultDeliveryVisit.
    /// </summary>
    public class GetProspectiveRouteVisitsReturnObject_PickupDeliveryAssociation
    {
        public int PickupVisitOrdinal { get; set; }

        public List<GetProspectiveRouteVisitsReturnObject_DeliveryEntry> DeliveryList { get; set; }
    }

    /// <summary>
    /// The rush data sits on this entry rather than on the visit, so rush is a property of the
    /// pickup-delivery pairing, not of the delivery visit.
    /// </summary>
    public class GetProspectiveRouteVisitsReturnObject_DeliveryEntry
    {
        public int DeliveryVisitOrdinal { get; set; }

        public bool IsRush { get; set; }

        public decimal RushSurcharge { get; set; }

        public string RushSurchargeAdjName { get; set; }

        public string RushCaption { get; set; }
    }

    public class GetProspectiveRouteVisitsReturnObject_Address
    {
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

    public class GetProspectiveRouteVisitsReturnObject_GeoLocation
    {
        public double Latitude { get; set; }
        public double Longitude { get; set; }

        public bool IsValid { get; set; }
    }
}
