using System;
using System.Globalization;
using System.Linq;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    [Collection(DeviceCollection.Name)]
    public class OrdersTests
    {
        private const string MainStreet = "5a000000-0000-0000-0000-000000000001";
        private readonly DeviceFixture _fixture;

        public OrdersTests(DeviceFixture fixture)
        {
            _fixture = fixture;
        }

        private void OpenJanesReadyOrders()
        {
            _fixture.LogIn("jane@example.test", "Secret123");
            _fixture.CloseDialogs();
            _fixture.Device.Tap("lvMenu", 4);
        }

        [Fact]
        public void MyOrders_ListsOrdersByState_AndARowOpensItsDetail()
        {
            OpenJanesReadyOrders();

            Assert.Equal("100207", _fixture.Text("vOrderRow_Name"));
            _fixture.Device.Tap("pager_title", 0);
            Assert.Equal("100201", _fixture.Text("vOrderRow_Name"));
            _fixture.Device.Tap("pager_title", 2);
            Assert.Equal("100150", _fixture.Text("vOrderRow_Name"));
            // Row 0 is the list's header, row 1 the store.
            _fixture.Device.Tap("LvOrders", 2);
            Assert.Equal("Invoice# 100150", _fixture.Device.Top.Title);
            Assert.Equal("7.25", _fixture.Text("TV_OrderDetail_Footer_TotalAmount"));
            Assert.Empty(_fixture.Device.Crashes);
        }

        [Fact]
        public void MyOrders_SessionDroppedAndPasswordChanged_SendsToLogin()
        {
            _fixture.LogIn("jane@example.test", "Secret123");
            _fixture.CloseDialogs();

            _fixture.Restoring(() =>
            {
                // The server forgets the session, the password changes on another device, and two minutes pass.
                _fixture.Device.Run(() => _fixture.App.SPOTAPIClient.Logout()).GetAwaiter().GetResult();
                _fixture.Customer("jane@example.test")["Password"] = "Changed1";
                var sessions = DB.Instance(_fixture.App.SQLiteDBConnectionProvider).SessionStorage;
                var session = sessions.GetSessionOrNull();
                session.Timestamp = DateTime.Now.AddMinutes(-2);
                sessions.Save(session);

                _fixture.Device.Tap("lvMenu", 4);
                Assert.IsType<LoginActivity>(_fixture.Device.Top);
                Assert.NotEmpty(_fixture.Device.Toasts);
            });
        }

        [Fact]
        public void OnMyWay_FromTheReadyOrders_TellsTheStoreWhenTheCustomerWillArrive()
        {
            _fixture.Restoring(() =>
            {
                // No hours: open whenever the test runs.
                _fixture.Server.Data["Stores"].AsArray().Single(s => (string)s["StoreID"] == MainStreet)["HoursOfOperationList"] = null;
                OpenJanesReadyOrders();
                _fixture.Device.Tap("button", 0);

                Assert.Equal("1", _fixture.Text("tvOrderCountValue"));
                Assert.Equal("15.00", _fixture.Text("tvTotalDueValue"));
                _fixture.Device.Tap("npIWillBeThereIn", 2);
                _fixture.Device.Tap("btnOnMyWay");
                Assert.Equal("On My Way", _fixture.Text("dialog_title"));
                var notice = _fixture.Server.Data["PickupNotices"].AsArray().Single();
                Assert.Equal(MainStreet, (string)notice["StoreID"]);
                var culture = new CultureInfo("en-US");
                Assert.Equal(15, (DateTime.Parse((string)notice["ExpectedDateTime"], culture) - DateTime.Parse((string)notice["TimeRequested"], culture)).TotalMinutes, 1);
            });
        }

        [Fact]
        public void OnMyWay_StoreClosedAllWeekWithoutHolidays_ShowsItsHours()
        {
            _fixture.Restoring(() =>
            {
                var store = _fixture.Server.Data["Stores"].AsArray().Single(s => (string)s["StoreID"] == MainStreet);
                foreach (var day in store["HoursOfOperationList"].AsArray())
                {
                    day["IsOpen"] = false;
                }
                store["HolidaySchedule"] = null;
                OpenJanesReadyOrders();
                _fixture.Device.Tap("button", 0);
                _fixture.Device.Tap("btnOnMyWay");

                Assert.Equal("Hours of Operation", _fixture.Text("txtTitle"));
            });
        }

        [Fact]
        public void OnMyWay_WithoutACardOnFile_AsksForWhatTheCashCreditLeavesDue()
        {
            _fixture.Restoring(() =>
            {
                OpenJanesReadyOrders();
                foreach (var card in _fixture.Customer("jane@example.test")["CreditCards"].AsArray())
                {
                    card["CardDisabled"] = true;
                }
                _fixture.Device.Tap("button", 0);

                // 15.00 due, 5.00 of cash credit.
                Assert.Equal("There will be an amount due of $10 when you arrive", _fixture.Text("dialog_text"));
            });
        }

        [Fact]
        public void PickupRequest_SchedulesTheChosenVisitWithInstructions_ThenCancelsIt()
        {
            _fixture.LogIn("jane@example.test", "Secret123");
            _fixture.CloseDialogs();

            _fixture.Restoring(() =>
            {
                _fixture.Device.Tap("lvMenu", 2);
                _fixture.Device.Tap("lvRouteVisits", 2);
                _fixture.Device.Type("etRouteInstructions", "Ring twice");
                _fixture.Device.Tap("btnRouteSubmit");
                _fixture.Device.Tap("dialog_active_button");

                var request = _fixture.Server.Data["Requests"].AsArray().Single();
                var secondPickup = _fixture.Server.Data["Visits"].AsArray()
                    .Where(v => (string)v["VisitType"] == "P" && (string)v["StoreID"] == MainStreet).Select(v => (string)v["ETAStart"]).OrderBy(d => d).ElementAt(1);
                Assert.Equal(secondPickup.Substring(0, 10), (string)request["PickupDate"]);
                Assert.Equal("Ring twice", (string)request["Comments"]);
                Assert.Equal("Already Scheduled", _fixture.Text("routePickupRowComments", 1));

                _fixture.Device.Tap("btnRouteCancel");
                Assert.Empty(_fixture.Server.Data["Requests"].AsArray());
            });
        }
    }
}
