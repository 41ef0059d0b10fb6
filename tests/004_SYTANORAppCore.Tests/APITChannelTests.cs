using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using SPOTServer;
using Xunit;

namespace SPOT.App.Core.Tests
{
    /// <summary>APITChannel as the app uses it, against the server stand-in started in-process.</summary>
    public class APITChannelTests : IAsyncLifetime
    {
        const string Account = "LOCAL-ACCOUNT-KEY";
        static readonly Guid MainStreet = Guid.Parse("5a000000-0000-0000-0000-000000000001");
        Server server;
        TestHost host;
        string url;

        static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public async Task InitializeAsync()
        {
            var port = FreePort();
            server = Server.Start(port);
            url = $"http://127.0.0.1:{port}";
            host = await TestHost.StartAsync();
            SPOTApp.APIT = new APITChannel(url);
            SPOTApp.SessionAutoRenewSPAccountNodeID = null;
        }

        public Task DisposeAsync()
        {
            server.Dispose();
            return Task.CompletedTask;
        }

        Task<APITResult<UserInfo>> Login(string password = "Counter1", string pin = "") =>
            SPOTApp.APIT.LoginUserAsync(Account, "ann", password, SPOTApp.DeviceKey, SPOTApp.DeviceDetails, false, pin);

        [Fact]
        public async Task Login_UserSettings_AndStores()
        {
            var login = await Login(pin: "1234");
            Assert.False(login.Failed, login.Message);
            Assert.Equal("AL", SPOTApp.CurrentUserInfo.Initials);
            var saved = SPOTApp.DB.GetValue<LoginInfo>("LastLoginInfo").Result;
            Assert.Equal(("ann", "1234", login.ResultObject.SessionID), (saved.UserName, saved.LoginPin, saved.SessionID));

            var rights = await SPOTApp.APIT.GetUserSettings(SPOTApp.CurrentUserInfo.UserID, CachePolicy.RefreshAndContinue);
            Assert.True(rights.ResultObject.Rights.System.AllowActivityInOtherStores);
            Assert.True((await SPOTApp.APIT.GetUserSettings(SPOTApp.CurrentUserInfo.UserID)).FromCache);

            SPOTApp.SessionAutoRenewSPAccountNodeID = MainStreet;
            var stores = await SPOTApp.APIT.LoadStores(true);
            Assert.True(stores.ResultObject, stores.Message);
            Assert.Equal("Main Street", SPOTApp.CurrentStore.Name);
            Assert.Contains(SPOTApp.CurrentStoreSettings.ProcessSteps, p => p.Name == "Rack");
            var cached = await SPOTApp.APIT.GetStoreList(CachePolicy.CacheElseGetFreshAndCache);
            Assert.True(cached.FromCache);
            Assert.Equal(2, cached.ResultObject.Count);

            Assert.False((await SPOTApp.APIT.Logoff()).Failed);
        }

        [Fact]
        public async Task Racking_PriceLater_History_OtherInvoices_AndInventory()
        {
            await Login();
            SPOTApp.SessionAutoRenewSPAccountNodeID = MainStreet;
            await SPOTApp.APIT.LoadStores();
            var user = SPOTApp.CurrentUserInfo.UserID;

            var racked = await SPOTApp.APIT.UpdateProductionStatus("Rack", "100201", "0043", null, user);
            Assert.True(racked.ResultObject.Success, racked.Message);
            var priceLater = Assert.Single(racked.ResultObject.PriceLaterItems);
            Assert.False((await SPOTApp.APIT.InsertPriceLaterScan(priceLater.ItemInstanceID, 12.50m)).Failed);
            Assert.Empty((await SPOTApp.APIT.UpdateProductionStatus("Rack", "100201", "0043", null, user)).ResultObject.PriceLaterItems);

            var invoice = (await SPOTApp.APIT.LookupInvoiceAsync("100201")).ResultObject;
            Assert.Equal((129, "Rack"), (invoice.InternalStatusID, invoice.ProductionStatusName));
            var history = (await SPOTApp.APIT.LookupInvoiceHistoryAsync("100201")).ResultObject;
            Assert.Equal(new[] { "0043", "0043" }, history.Items.Select(i => i.RackLocation));

            var others = await SPOTApp.APIT.GetOtherInvoices("100201", MainStreet, SPOTApp.CurrentStoreSettings.ProcessSteps[1].InstanceID);
            Assert.Equal("100202@0042", string.Join(",", others.ResultObject.Select(o => $"{o.InvoiceKey}@{o.RackLocation}")));

            Assert.False((await SPOTApp.APIT.InsertInventoryScan("100202", "0099")).Failed);
            Assert.Equal("0099", (await SPOTApp.APIT.LookupInvoiceHistoryAsync("100202")).ResultObject.Items.Last().RackLocation);

            var noStep = await SPOTApp.APIT.UpdateProductionStatus("Pressing", "100201", "", null, user);
            Assert.Equal("Could not find step 'Pressing'", noStep.Message);
            var unknown = await SPOTApp.APIT.InsertInventoryScan("999999", "0001");
            Assert.Equal("Invoice not found", unknown.Message);
        }

        [Fact]
        public async Task Routes_HSL_Bags_AndCustomers()
        {
            await Login();
            var routes = await SPOTApp.APIT.GetRouteList(MainStreet, CachePolicy.CacheElseGetFreshAndCache);
            Assert.Equal("North Route", Assert.Single(routes.ResultObject).RouteName);
            Assert.True((await SPOTApp.APIT.GetRouteList(MainStreet, CachePolicy.CacheFirstThenAPI)).FromCache);
            SPOTApp.APIT.ClearRouteListCache();
            Assert.False((await SPOTApp.APIT.GetRouteList(MainStreet, CachePolicy.CacheFirstThenAPI)).FromCache);

            var hsl = (await SPOTApp.APIT.GetHSLInfo("H0003")).ResultObject;
            Assert.Equal(("100202", "Doe, Jane"), (hsl.LastInvoiceKey, hsl.ClientAccountName));
            var image = await SPOTApp.APIT.SaveHSLImage(hsl.InstanceID, SPOTApp.CurrentUserInfo.UserID, DateTime.Now, Convert.ToBase64String(new byte[] { 1, 2 }), "torn");
            Assert.False(image.Failed, image.Message);
            Assert.Contains(image.ResultObject.InstanceID.ToString(), (await SPOTApp.APIT.GetHSLInfo("H0003")).ResultObject.Detail["Images"]);

            var customer = (await SPOTApp.APIT.LookupCustomerByLexicalKey("C1001")).ResultObject;
            Assert.True(customer.Found);
            var bag = await SPOTApp.APIT.AssignBag(customer.InstanceID, SPOTApp.CurrentUserInfo.UserID, "^555");
            Assert.NotNull(bag.ResultObject.ClientAccountBagAssignmentID);
            var other = (await SPOTApp.APIT.LookupCustomerByLexicalKey("C1002")).ResultObject;
            Assert.Equal("Bag is assigned to another customer", (await SPOTApp.APIT.AssignBag(other.InstanceID, SPOTApp.CurrentUserInfo.UserID, "^555")).Message);
        }

        [Fact]
        public async Task Licensing_IsRefused_AndNoLicenceIsTaken()
        {
            await Login();
            var info = await SPOTApp.APIT.RetrieveLicenseInfoAll();
            var register = await SPOTApp.APIT.RegisterDeviceLicense("T", "A");
            var purchase = await SPOTApp.APIT.SaveToLicenseStore("T", 1, "+");
            Assert.All(new[] { info.Failed, register.Failed, purchase.Failed }, Assert.True);
            Assert.Contains("not licensed", info.Message);
            Assert.Null(info.ResultObject);
            Assert.Null(SPOTApp.AppLicense);
            Assert.Null(host.BackupLicense);
        }

        [Fact]
        public async Task ExpiredSession_IsRenewedWithTheSavedLogin_ElseTheUserIsSentToLogin()
        {
            await Login(pin: "1234");
            SPOTApp.APIT.CurrentLoginInfo.SessionID = "expired";
            var stores = await SPOTApp.APIT.GetStoreList(CachePolicy.ForceRefresh);
            Assert.False(stores.Failed, stores.Message);
            Assert.NotEqual("expired", SPOTApp.APIT.CurrentLoginInfo.SessionID);
            Assert.Empty(host.Messages);

            SPOTApp.APIT.CurrentLoginInfo.SessionID = "expired";
            SPOTApp.APIT.CurrentLoginInfo.LoginPin = "0000";
            var refused = await SPOTApp.APIT.GetStoreList(CachePolicy.ForceRefresh);
            Assert.Equal("Login failed.", refused.Message);
            Assert.Equal("Login failed: You were signed out. Please login again.", Assert.Single(host.Messages));
            Assert.Equal(1, host.Relogins);
        }

        [Fact]
        public async Task ErrorPaths()
        {
            var missing = await SPOTApp.APIT.GetStoreList();
            Assert.Equal("Account Key Missing", missing.Message);

            var badLogin = await Login("wrong");
            Assert.Equal("Login failed.", badLogin.Message);
            Assert.Null(SPOTApp.DB.GetValue<LoginInfo>("LastLoginInfo").Result);

            var unknownAccount = await SPOTApp.APIT.LoginUserAsync("NO-SUCH-ACCOUNT", "ann", "Counter1", SPOTApp.DeviceKey, SPOTApp.DeviceDetails);
            Assert.Equal("Account Not Recognized", unknownAccount.Message);

            await Login();
            server.Dispose();
            var down = await SPOTApp.APIT.GetStoreList(CachePolicy.ForceRefresh);
            Assert.True(down.Failed);
            Assert.NotNull(down.Exception);
        }
    }
}
