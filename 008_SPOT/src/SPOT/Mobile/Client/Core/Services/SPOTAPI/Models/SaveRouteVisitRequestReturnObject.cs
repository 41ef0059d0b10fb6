/*
 * Reply with the pickup ID and a transaction number, both public fields.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class SaveRouteVisitRequestReturnObject
	{
		public Guid PickupID;
		public int TransactionNumber;
    }
}
