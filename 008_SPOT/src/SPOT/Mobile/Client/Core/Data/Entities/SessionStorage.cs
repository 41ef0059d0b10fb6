/*
 * Single-row record of the current session, with Id fixed at 0 so each save overwrites it. It
 * holds authentication state and credentials, customer and store identity, account-type flags,
 * password expiry details, session id, user agent and push token, plus a Timestamp.
 */
using SQLite;
using System;


namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class SessionStorage
    {

        /// <summary>
        /// The getter returns 0 and the setter discards its value, so the stored key never changes.
        /// </summary>
        [PrimaryKey]
        public int Id { get { return 0; } set { } }

        public DateTime Timestamp { get; set; }

        public bool IsAuthenticated { get; set; }

        public string EmailAddress { get; set; }

        public string Password { get; set; }

        public string AuthProvider { get; set; }

        public string AuthToken { get; set; }

        public string CustomerID { get; set; }

        public string CustomerName { get; set; }

        public string CustomerStoreID { get; set; }

        public string CustomerStoreName { get; set; }

        public bool IsAr { get; set; }

        public bool IsRoute { get; set; }

        public string PasswordComment { get; set; }

        public DateTime PasswordExpires { get; set; }

        public bool ChangePassword { get; set; }

        public string SessionID { get; set; }

        public string UserAgent { get; set; }

        public string PushToken { get; set; }

    }
}
