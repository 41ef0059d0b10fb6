/*
 * Override for one service window. AppliesToDaysOfWeek is a single int covering the days, and the
 * override carries its own service types and fee.
 */
using System;
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class ServiceWindowOverride
	{
		public Guid ID { get; set; }
		public Guid ServiceWindowID { get; set; }
		public int AppliesToDaysOfWeek { get; set; }
		public List<ServiceType> ServiceTypes { get; set; }
		public decimal ServiceFee { get; set; }
    }
}
