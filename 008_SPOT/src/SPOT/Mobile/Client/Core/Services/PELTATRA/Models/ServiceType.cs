using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Services.PELTATRA;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class ServiceType
	{
		public string Name { get; set; }
		public List<VisitType> VisitTypes { get; set; }
    }
}
