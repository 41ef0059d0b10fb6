/*
 * A named service type holding a list of visit types, each of which is only a name.
 */
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class ServiceType
	{
		public string Name { get; set; }
		public List<VisitType> VisitTypes { get; set; }
    }
}
