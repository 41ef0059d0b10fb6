/*
 * Names a service plan customer and stop, with both IDs held as strings.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class ServicePlanCustomerIDParams
	{
		public string ServicePlanCustomerID { get; set; }
		public string ServicePlanStopID { get; set; }
    }
}
