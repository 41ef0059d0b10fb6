/*
 * Login result, implementing ISPOTAPIReturnObject: it names the customer and their store, carries
 * a session ID and user agent, and gives password state through an expiry, a comment and a
 * must-change flag.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class LoginReturnObject : ISPOTAPIReturnObject
    {
        public string CustomerID { get; set; }
        public string CustomerName { get; set; }
        public string CustomerStoreID { get; set; }
        public string CustomerStoreName { get; set; }
        public bool IsAr { get; set; }
        public bool IsRoute { get; set; }
        public string PasswordComment { get; set; }
        /// <summary>
        /// This is a non-nullable DateTime, so if it is never assigned it holds default(DateTime),
        /// not null.
        /// </summary>
        public DateTime PasswordExpires { get; set; }
        public bool ChangePassword { get; set; }
        public string SessionID { get; set; }
        public string UserAgent { get; set; }
	}
}
