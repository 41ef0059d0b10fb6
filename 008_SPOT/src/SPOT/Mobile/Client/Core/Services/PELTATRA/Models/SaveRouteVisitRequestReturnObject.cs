using System;
using SPOT.Mobile.Client.Core.Services.PELTATRA;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class SaveRouteVisitRequestReturnObject
	{
		public Guid PickupID;
		public int TransactionNumber;
    }
}
