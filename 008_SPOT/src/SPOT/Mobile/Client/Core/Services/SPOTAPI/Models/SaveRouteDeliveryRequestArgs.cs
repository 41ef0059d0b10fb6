/*
 * Request to add a delivery to a route session. It holds the stop position, ETA offset and detour
 * figures as ints, the date, time window, route, rush fee details, and terms and standby flags.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class SaveRouteDeliveryRequestArgs
	{
		public string RouteSessionID { get; set; }
		public int InsertAsStopNumber { get; set; }
		public int ETAOffset { get; set; }
		public int DetourTime { get; set; }
		public int DetourDistance { get; set; }
		/// <summary>
		/// Nullable DateTime, whereas SaveRouteVisitRequestArgs holds its DeliveryDate as a string.
		/// </summary>
		public DateTime? DeliveryDate { get; set; }
		public string Comments { get; set; }
		public string InstructionsRequests { get; set; }
		public int DeliveryType { get; set; }
		public string DeliveryComments { get; set; }
		public string DeliveryTimeRange { get; set; }
		public string DeliveryStartTime { get; set; }
		public string DeliveryEndTime { get; set; }
		public string DeliveryRouteID { get; set; }
		public string DeliveryRouteName { get; set; }
		public bool DeliveryIsRegular { get; set; }
		public bool DeliveryIsCancelled { get; set; }
		public bool DeliveryIsRush { get; set; }
		public string DeliveryRushCaption { get; set; }
		public decimal DeliveryRushFee { get; set; }
		public string DeliveryRushFeeAdjName { get; set; }
		public string DeliveryRushDate { get; set; }
		public bool AcceptTerms { get; set; }
		public bool AcceptTermsBypass { get; set; }
		public bool StandbyEnabled { get; set; }

		/// <summary>
		/// Defaults to "Delivery", so a new instance needs no setting, though a caller can still
		/// overwrite it.
		/// </summary>
		public string VisitType { get; set; } = "Delivery";

		/// <summary>
		/// Starts as an empty object, so callers can set its fields directly without a null check;
		/// assigning null is still possible.
		/// </summary>
		public SaveRouteDeliveryRequestArgs_Address DeliveryAddress { get; set; } = new SaveRouteDeliveryRequestArgs_Address();
	}
}
