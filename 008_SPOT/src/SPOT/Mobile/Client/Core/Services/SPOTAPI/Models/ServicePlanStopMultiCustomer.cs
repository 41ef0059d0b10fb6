/*
 * One customer's entry on a service plan stop. It holds the stop ID and ordinal, the customer ID,
 * disabled flag and contact details, visit types each with their usage types, instructions, a
 * reminder flag and service window overrides. TransferInvoices is an int, not a bool, and
 * DisableSaveServiceWindowOverrides is a separate flag alongside the override list.
 */
using System;
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class ServicePlanStopMultiCustomer
	{
		public Guid ID { get; set; }
		public Guid ServicePlanStopID { get; set; } 
		public int Ordinal { get; set; }
		public Guid CustomerID { get; set; }
		public bool CustomerDisabled { get; set; }
		public string CustomerName { get; set; }
		public string CustomerPhone { get; set; }
		public string CustomerEmailAddress { get; set; }
		public string CustomerAddress2 { get; set; }
		public List<VisitTypeWithUsageTypes> VisitUsageTypes { get; set; }
		public string Instructions { get; set; }
		public bool EnableVisitReminder { get; set; }
		public List<ServiceWindowOverride> ServiceWindowOverrides { get; set; }
		public bool DisableSaveServiceWindowOverrides { get; set; }
		public int TransferInvoices { get; set; }
	}
}
