/*
 * Pickup notice for one store: the store ID plus requested and expected times, both held as plain
 * strings.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class NotifyPickupArgs
    {
        public Guid StoreID { get; set; }  //Guid
        public string TimeRequested { get; set; }
        public string ExpectedDateTime { get; set; }
    }
}
