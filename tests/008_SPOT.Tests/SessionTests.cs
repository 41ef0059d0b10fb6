using System;
using System.Threading.Tasks;
using AutoMapper;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using Xunit;

namespace SPOT.Mobile.Client.Core.Tests
{
    /// <summary>
    /// The session manager against the SPOT API stand-in (stubs/SPOTServer).
    /// </summary>
    [Collection(AppCollection.Name)]
    public class SessionTests
    {
        private const string JaneID = "c0000000-0000-0000-0000-000000000001";
        private readonly AppFixture _f;

        public SessionTests(AppFixture fixture)
        {
            _f = fixture;
            _ = _f.Server;
            _f.DB.SessionStorage.ClearAllCachedData();
        }

        [Fact]
        public async Task Token_login_relogin_and_logout()
        {
            var customer = _f.App.Services.Customer;
            var sessions = _f.DB.SessionStorage;

            // an anonymous session from GetToken
            Assert.False(await customer.IsAuthenticated());
            var anonymous = sessions.GetSessionOrNull();
            Assert.False(string.IsNullOrEmpty(anonymous.SessionID));
            Assert.Null(anonymous.CustomerID);

            var session = await customer.Login("jane@example.test", "Secret123");
            Assert.True(session.IsAuthenticated);
            Assert.True(await customer.IsAuthenticated());
            Assert.Equal(JaneID, customer.GetCustomerID());
            var stored = sessions.GetSessionOrNull();
            Assert.Equal(session.SessionID, stored.SessionID);
            Assert.Equal("jane@example.test", stored.EmailAddress);
            await _f.App.SPOTAPIClient.Ping(session);

            // the server drops the session; a call that asks for a new one logs in again with the stored credentials
            await _f.App.SPOTAPIClient.Logout();
            await Assert.ThrowsAsync<SPOTAPIException>(() => _f.App.SPOTAPIClient.Ping(session));
            await customer.CheckEmail("someone.new@example.test");
            var renewed = sessions.GetSessionOrNull();
            Assert.NotEqual(session.SessionID, renewed.SessionID);
            Assert.True(renewed.IsAuthenticated);
            Assert.Equal(JaneID, renewed.CustomerID);
            var renewedSession = Mapper.Map<SPOTAPISessionModel>(renewed);
            await _f.App.SPOTAPIClient.Ping(renewedSession);

            // logout forgets the session and the credentials unless "remember me" is set
            var storage = _f.App.Services.Storage;
            var local = storage.GetLocalStorage();
            local.RememberMe = false;
            local.EmailAddress = "jane@example.test";
            local.Password = "Secret123";
            storage.SaveLocalStorage(local);
            await customer.Logout(Guid.Empty);
            await Assert.ThrowsAsync<SPOTAPIException>(() => _f.App.SPOTAPIClient.Ping(renewedSession));
            await customer.GetStates(s => { }, CachePolicy.OnlyActualData);
            Assert.False(await customer.IsAuthenticated());
            Assert.Null(sessions.GetSessionOrNull().EmailAddress);
            Assert.False(storage.GetLocalStorage().HasCredentials());
        }

        [Fact]
        public async Task A_stale_session_the_server_dropped_is_replaced()
        {
            var customer = _f.App.Services.Customer;
            var session = await customer.Login("jane@example.test", "Secret123");
            await _f.App.SPOTAPIClient.Logout();
            var stored = _f.DB.SessionStorage.GetSessionOrNull();
            stored.Timestamp = DateTime.Now.AddMinutes(-2);
            _f.DB.SessionStorage.Save(stored);

            Assert.True(await customer.IsAuthenticated());
            Assert.NotEqual(session.SessionID, _f.DB.SessionStorage.GetSessionOrNull().SessionID);
            await customer.GetStates(s => { }, CachePolicy.OnlyActualData);
        }

        [Fact]
        public async Task Relogin_with_a_stored_external_token()
        {
            var customer = _f.App.Services.Customer;
            var session = await customer.LoginViaExternalAuth("facebook", "fb-token-jane");
            var stored = _f.DB.SessionStorage.GetSessionOrNull();
            Assert.Equal("facebook", stored.AuthProvider);
            Assert.Null(stored.Password);

            await _f.App.SPOTAPIClient.Logout();
            await customer.CheckEmail("someone.new@example.test");
            var renewed = _f.DB.SessionStorage.GetSessionOrNull();
            Assert.NotEqual(session.SessionID, renewed.SessionID);
            Assert.True(renewed.IsAuthenticated);
            Assert.Equal(JaneID, renewed.CustomerID);
            Assert.Equal("fb-token-jane", renewed.AuthToken);
        }
    }
}
