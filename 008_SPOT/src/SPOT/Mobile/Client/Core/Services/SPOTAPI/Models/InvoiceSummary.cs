/*
 * Holds one invoice's summary as settable properties with no logic: identifiers are Guids, status
 * is an integer code, and prices, balances and dates are strings the class never parses. Route,
 * hotel and locker IDs are nullable Guids, each paired with a name string.
 */
using System;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class InvoiceSummary
    {
        public Guid InvoiceID { get; set; }

        public string InvoiceKey { get; set; }

        public Guid SPAccountNodeID { get; set; }

        public string SPAccountNodeName { get; set; }

        public Guid VisitID { get; set; }

        public int CurrentStatusID { get; set; }

        public bool Voided { get; set; }

        public string PromisedDate { get; set; }

        public int PieceCount { get; set; }

        /// <summary>
        /// Price and Balance are strings, so any arithmetic must parse them first.
        /// </summary>
        public string Price { get; set; }

        public string Balance { get; set; }

        public string DepartmentGroupName { get; set; }

        public string DropoffDateTime { get; set; }

        public string ReadyDateTime { get; set; }

        public string SoldDateTime { get; set; }

        public bool OnStorageConveyor { get; set; }

        public string ServiceType { get; set; }

        public Guid? RouteID { get; set; }

        public string RouteName { get; set; }

        public Guid? HotelID { get; set; }

        public string HotelName { get; set; }

        public Guid? LockerID { get; set; }

        public string LockerName { get; set; }
    }
}
