using System;
using System.Threading.Tasks;
using AutoMapper;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Data.Infrastructure;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI
{
    /// <summary>
    /// The SPOT API session provider: an anonymous session from GetToken, a customer session from Login,
    /// both kept in the DB's SessionStorage together with the credentials they were made with.
    /// </summary>
    public class SPOTAPISessionManager : ISessionProvider
    {
        private readonly DB _db;
        private readonly SPOTAPIClient _client;

        public SPOTAPISessionManager(DB db, SPOTAPIClient client)
        {
            _db = db;
            _client = client;
        }

        /// <summary>
        /// Returns the stored session; with forceNew, with none stored, or with one the server no longer knows, makes a new one:
        /// a login again with the stored credentials or token, else an anonymous session.
        /// </summary>
        public async Task<SPOTAPISessionModel> GetSession(string osDescription, bool forceNew = false)
        {
            var stored = _db.SessionStorage.GetSessionOrNull();
            if (!forceNew && !string.IsNullOrEmpty(stored?.SessionID) && await IsAlive(stored))
            {
                return Mapper.Map<SPOTAPISessionModel>(stored);
            }

            return await NewSession(stored, osDescription);
        }

        /// <summary>
        /// A session not confirmed for a minute (its Timestamp) is pinged: the server drops sessions, on a restart say,
        /// and then answers "Invalid or expired session".
        /// </summary>
        private async Task<bool> IsAlive(SessionStorage stored)
        {
            if (stored.Timestamp > DateTime.Now.AddMinutes(-1))
            {
                return true;
            }

            try
            {
                await _client.Ping(Mapper.Map<SPOTAPISessionModel>(stored));
            }
            catch (SPOTAPIException e) when (e.Message == "Invalid or expired session")
            {
                return false;
            }

            stored.Timestamp = DateTime.Now;
            _db.SessionStorage.Save(stored);
            return true;
        }

        private async Task<SPOTAPISessionModel> NewSession(SessionStorage stored, string osDescription)
        {
            if (!string.IsNullOrEmpty(stored?.EmailAddress) && !string.IsNullOrEmpty(stored.Password))
            {
                return await GetSessionWithCredentials(stored.EmailAddress, stored.Password, osDescription);
            }

            if (!string.IsNullOrEmpty(stored?.AuthProvider) && !string.IsNullOrEmpty(stored.AuthToken))
            {
                return await GetSessionWithAuthorization(stored.AuthProvider, stored.AuthToken, osDescription);
            }

            var token = await _client.GetToken();
            var session = new SPOTAPISessionModel
            {
                SessionID = token.SessionID,
                CustomerID = token.CustomerID,
                CustomerName = token.CustomerName,
                CustomerStoreID = token.CustomerStoreID,
                CustomerStoreName = token.CustomerStoreName,
                IsAr = token.IsAr,
                IsRoute = token.IsRoute,
                PasswordComment = token.PasswordComment,
                UserAgent = token.UserAgent
            };
            Save(session, null);
            return session;
        }

        public async Task<SPOTAPISessionModel> GetSessionWithCredentials(string login, string password, string osDescription)
        {
            var token = await _client.GetToken();
            var result = await _client.Login(login, password, token.SessionID, osDescription);

            return Save(LoggedIn(result, token), s =>
            {
                s.EmailAddress = login;
                s.Password = password;
            });
        }

        public async Task<SPOTAPISessionModel> GetSessionWithAuthorization(string authProvider, string authToken, string osDescription)
        {
            var token = await _client.GetToken();
            var result = await _client.LoginViaExternalAuth(authProvider, authToken, token.SessionID, osDescription);

            return Save(LoggedIn(result, token), s =>
            {
                s.AuthProvider = authProvider;
                s.AuthToken = authToken;
            });
        }

        public void ClearSessionAndCredentials()
        {
            _db.SessionStorage.ClearAllCachedData();
        }

        private static SPOTAPISessionModel LoggedIn(Models.LoginReturnObject result, Models.GetTokenReturnObject token)
        {
            var session = Mapper.Map<SPOTAPISessionModel>(result);
            if (string.IsNullOrEmpty(session.SessionID))
            {
                session.SessionID = token.SessionID;
            }
            return session;
        }

        private SPOTAPISessionModel Save(SPOTAPISessionModel session, System.Action<SessionStorage> credentials)
        {
            var previous = _db.SessionStorage.GetSessionOrNull();
            var storage = Mapper.Map<SessionStorage>(session);
            storage.PushToken = previous?.PushToken;
            credentials?.Invoke(storage);
            _db.SessionStorage.Save(storage);
            return session;
        }
    }
}
