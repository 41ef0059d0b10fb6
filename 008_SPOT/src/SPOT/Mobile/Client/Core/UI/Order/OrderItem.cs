using System;
using SPOT.Mobile.Client.Core.Common.Enums;

namespace SPOT.Mobile.Client.Core.UI.Order
{
    /// <summary>
    /// Generalized order item.
    /// </summary>
    public class OrderItem
    {
        /// <summary>
        /// Invoice ID.
        /// </summary>
        public Guid InvoiceID { get; set; }

        /// <summary>
        /// Invoice key.
        /// </summary>
        public string InvoiceKey { get; set; }

        /// <summary>
        /// SPAccountNodeID.
        /// </summary>
        public Guid SPAccountNodeID { get; set; }

        /// <summary>
        /// SPAccountNodeName.
        /// </summary>
        public string SPAccountNodeName { get; set; }

        /// <summary>
        /// VisitID.
        /// </summary>
        public Guid VisitID { get; set; }

        /// <summary>
        /// CurrentStatusID.
        /// </summary>
        public int CurrentStatusID { get; set; }

        /// <summary>
        /// Voided.
        /// </summary>
        public bool Voided { get; set; }

        /// <summary>
        /// PromisedDate.
        /// </summary>
        public string PromisedDate { get; set; }

        /// <summary>
        /// PieceCount.
        /// </summary>
        public int PieceCount { get; set; }

        /// <summary>
        /// Price.
        /// </summary>
        public string Price { get; set; }

        /// <summary>
        /// Balance.
        /// </summary>
        public string Balance { get; set; }

        /// <summary>
        /// ReadyDateTime.
        /// </summary>
        public string ReadyDateTime { get; set; }

        /// <summary>
        /// SoldDateTime.
        /// </summary>
        public string SoldDateTime { get; set; }

        /// <summary>
        /// OnStorageConveyor.
        /// </summary>
        public bool OnStorageConveyor { get; set; }

        /// <summary>
        /// ServiceType.
        /// </summary>
        public string ServiceType { get; set; }

        /// <summary>
        /// RouteID.
        /// </summary>
        public Guid? RouteID { get; set; }

        /// <summary>
        /// RouteName.
        /// </summary>
        public string RouteName { get; set; }

        /// <summary>
        /// HotelID.
        /// </summary>
        public Guid? HotelID { get; set; }

        /// <summary>
        /// HotelName.
        /// </summary>
        public string HotelName { get; set; }

        /// <summary>
        /// LockerID.
        /// </summary>
        public Guid? LockerID { get; set; }

        /// <summary>
        /// LockerName.
        /// </summary>
        public string LockerName { get; set; }

        /// <summary>
        /// Get invoice date formatted by dateFormat.
        /// </summary>
        /// <param name="invoiceFilter">Selected InvoiceFilterType.</param>
        /// <param name="dateFormat">Date format to apply.</param>
        public string GetInvoiceDate(InvoiceFilterType invoiceFilter, string dateFormat)
        {
            switch (invoiceFilter)
            {
                case InvoiceFilterType.DetailedInProcess: return FormatInvoiceDate(PromisedDate, dateFormat);
                case InvoiceFilterType.ReadyRacked: return FormatInvoiceDate(ReadyDateTime, dateFormat);
                case InvoiceFilterType.SoldClosed: return FormatInvoiceDate(SoldDateTime, dateFormat);
                default: return string.Empty;
            }
        }

        private string FormatInvoiceDate(string date, string dateFormat)
        {
            if (date == null)
                return string.Empty;

            if (DateTime.TryParse(date, out DateTime dateTime))
                return dateTime.ToString(dateFormat);
            return date;
        }
    }
}
