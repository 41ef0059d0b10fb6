using SPOT.Mobile.Client.Core.Services.PELTATRA;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class ServicePlanCustomerIDParams
	{
		public string ServicePlanCustomerID { get; set; }
		public string ServicePlanStopID { get; set; }
    }
}
