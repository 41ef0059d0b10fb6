/*
 * Push token settings for a customer and application on a platform, with Enabled as an on or off
 * flag.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class SetPushTokenArgs
    {
        public Guid CustomerID { get; set; }
        public Guid ApplicationID { get; set; }
        public string Platform { get; set; }
        public string PushToken { get; set; }
        public bool Enabled { get; set; }
    }
}
