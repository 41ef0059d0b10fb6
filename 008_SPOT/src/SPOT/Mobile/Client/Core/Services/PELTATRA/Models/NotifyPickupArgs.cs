using System;
using SPOT.Mobile.Client.Core.Services.PELTATRA;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class NotifyPickupArgs
    {
        public Guid StoreID { get; set; }  //Guid
        public string TimeRequested { get; set; }
        public string ExpectedDateTime { get; set; }
    }
}
