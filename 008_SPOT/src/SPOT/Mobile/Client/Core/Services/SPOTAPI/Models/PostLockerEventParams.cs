/*
 * Event for one locker by ID, with the type and comments as strings and the affected invoices as a
 * list of IDs.
 */
using System;
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class PostLockerEventParams
	{
		public Guid LockerID { get; set; }
		public string EventType { get; set; }
		public string Comments { get; set; }
		public List<Guid> InvoiceIDList { get; set; }
    }
}
