/*
 * Single-row table of values kept across launches. Id always reads 0 and ignores writes, so every
 * save replaces the same row. It holds remember-me and welcome flags, saved credentials, an auth
 * token and the last known location, serialized into a text column.
 */
using System;
using SQLite;
using SQLiteNetExtensions.Attributes;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class LocalStorage
    {
        [PrimaryKey]
        public int Id { get { return 0; } set { } }

        public bool RememberMe { get; set; }

        public string AuthProvider { get; set; }

        public string AuthToken { get; set; }

        public string EmailAddress { get; set; }

        public string Password { get; set; }

        public bool SkipWelcome { get; set; }

        /// <summary>
        /// Credentials and tokens each count only when both parts are non-empty. The Reset methods
        /// set empty strings, which turn these checks false, and they change only this object until
        /// it is written back.
        /// </summary>
        public bool HasCredentials()
        {
            return (!String.IsNullOrEmpty(this.EmailAddress) && !String.IsNullOrEmpty(this.Password));
        }

        public void ResetCredentials()
        {
            this.EmailAddress = String.Empty;
            this.Password = String.Empty;
        }

        public bool HasAuthToken()
        {
            return (!String.IsNullOrEmpty(this.AuthProvider) && !String.IsNullOrEmpty(this.AuthToken));
        }

        public void ResetAuthToken()
        {
            this.AuthProvider = String.Empty;
            this.AuthToken = String.Empty;
        }

        public string LastKnownLocationBlob { get; set; }

        [TextBlob("LastKnownLocationBlob")]
        public GeoLocation LastKnownLocation { get; set; }

    }
}
