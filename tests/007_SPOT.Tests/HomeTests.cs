using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.Json.Nodes;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Android.UI.OnMyWay;
using SPOT.Mobile.Client.Android.UI.Orders;
using SPOT.Mobile.Client.Android.UI.Route;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    [Collection(DeviceCollection.Name)]
    public class HomeTests
    {
        private readonly DeviceFixture _fixture;

        public HomeTests(DeviceFixture fixture)
        {
            _fixture = fixture;
        }

        // Logs in as the login screen does with "remember me" (the credentials stay on the device), then starts from the launcher.
        internal static void LogIn(DeviceFixture f, string email, string password)
        {
            f.Device.Reset();
            f.Device.Run(async () =>
            {
                var storage = f.App.Services.Storage;
                storage.ClearLocalStorage();
                var local = storage.GetLocalStorage();
                local.RememberMe = local.SkipWelcome = true;
                local.EmailAddress = email;
                local.Password = password;
                storage.SaveLocalStorage(local);
                await f.App.Services.Customer.Login(email, password);
            }).GetAwaiter().GetResult();
            f.Device.Launch();
        }

        // A fresh start from the launcher after the menu's Log Out (DeviceFixture.Launch keeps a session a test left).
        private void LaunchLoggedOut()
        {
            _fixture.Device.Run(() => _fixture.App.Services.Customer.Logout(_fixture.App.Context.AppInstance.AppID)).GetAwaiter().GetResult();
            _fixture.Launch();
        }

        internal static void CloseDialogs(DeviceFixture f)
        {
            while (f.Device.TopDialog != null)
            {
                f.Device.Tap("dialog_negative_button");
            }
        }

        // The server's data as it was before the step, whatever the step changed.
        internal static void Restoring(DeviceFixture f, Action step)
        {
            var saved = f.Server.Data.DeepClone().AsObject();
            try
            {
                step();
            }
            finally
            {
                foreach (var key in f.Server.Data.Select(p => p.Key).ToList())
                {
                    f.Server.Data[key] = saved[key]?.DeepClone();
                }
            }
        }

        internal static JsonObject Customer(DeviceFixture f, string email) =>
            f.Server.Data["Customers"].AsArray().Single(c => (string)c["EmailAddress"] == email).AsObject();

        private void Push(string title, string action) => _fixture.Device.Push(new Dictionary<string, string>
        {
            ["gcm.notification.title"] = title, ["gcm.notification.body"] = "Come and see", ["velrenia_action"] = action
        });

        [Fact]
        public void Home_GreetsTheCustomer_AndOffersToScheduleTheDeliveryOfReadyOrders()
        {
            LogIn(_fixture, "jane@example.test", "Secret123");

            Assert.Contains("Jane", _fixture.Device.Run(() => _fixture.Device.Top.FindViewById<global::Android.Widget.TextView>(Resource.Id.welcomeCaption).Text));
            Assert.Equal("Orders ready", _fixture.Text("dialog_title"));
            _fixture.Device.Tap("dialog_active_button");
            Assert.IsType<RoutePickupActivity>(_fixture.Device.Top);
            Assert.Equal("Route Delivery Request", _fixture.Text("header_app_title"));
            Assert.Empty(_fixture.Device.Crashes);
        }

        [Fact]
        public void Menu_EachItemOpensItsScreen()
        {
            LogIn(_fixture, "jane@example.test", "Secret123");
            CloseDialogs(_fixture);

            var screens = new[] { "ProfileActivity", "OrderActivity", "RoutePickupActivity", "LockerOrderActivity", "OrderActivity",
                "CouponActivity", "GiftCardsActivity", "FreeCleaningActivity", "PricingActivity", "HelpActivity" };
            for (var row = 0; row < screens.Length; row++)
            {
                _fixture.Device.Tap("lvMenu", row);
                Assert.Equal(screens[row], _fixture.Device.Top.GetType().Name);
                for (var i = 0; i < 5 && !(_fixture.Device.Top is HomeActivity); i++)
                {
                    _fixture.Device.Back();
                }
            }
        }

        [Fact]
        public void UnpaidLockerOrder_PayNowPaysIt_AndShowsTheReadyOrders()
        {
            LogIn(_fixture, "jane@example.test", "Secret123");
            _fixture.Device.Tap("dialog_negative_button");

            Restoring(_fixture, () =>
            {
                Assert.Equal("Unpaid Orders Ready", _fixture.Text("dialog_title"));
                _fixture.Device.Tap("dialog_active_button");
                Assert.Equal("Payment Successful", _fixture.Text("dialog_title"));
                var invoice = _fixture.Server.Data["Invoices"].AsArray().Single(i => (string)i["InvoiceKey"] == "100207");
                Assert.Equal("0.00", (string)invoice["Balance"]);
                _fixture.Device.Tap("dialog_active_button");
                Assert.IsType<OrderActivity>(_fixture.Device.Top);
                Assert.Equal("100207", _fixture.Text("vOrderRow_Name"));
            });
        }

        [Fact]
        public void PayNow_RefusedByTheServer_ShowsItsMessage()
        {
            LogIn(_fixture, "jane@example.test", "Secret123");
            _fixture.Device.Tap("dialog_negative_button");

            Restoring(_fixture, () =>
            {
                foreach (var card in Customer(_fixture, "jane@example.test")["CreditCards"].AsArray())
                {
                    card["CardDisabled"] = true;
                }
                _fixture.Device.Tap("dialog_active_button");
                Assert.Equal("No payment method on file", _fixture.Text("dialog_text"));
            });
        }

        [Fact]
        public void ExpiredCard_WarnsAndOffersToUpdateTheCards()
        {
            LogIn(_fixture, "john@example.test", "Pass4567");

            Assert.Equal(AndroidApp.Settings.Views.Menu.CCOFExpiredWarning.Value, _fixture.Text("dialog_text"));
            _fixture.Device.Tap("dialog_active_button");
            Assert.Equal("CreditCardActivity", _fixture.Device.Top.GetType().Name);
        }

        [Fact]
        public void Widget_ButtonsOpenTheirScreens()
        {
            LaunchLoggedOut();
            _fixture.Device.Home();
            _fixture.Device.UpdateWidget();
            _fixture.Device.RunJobs();
            _fixture.Device.TapWidget("widget_login_btn");
            Assert.IsType<LoginActivity>(_fixture.Device.Top);

            LogIn(_fixture, "jane@example.test", "Secret123");
            _fixture.Device.Home();
            _fixture.Device.RunJobs();
            _fixture.Device.TapWidget("widget_pickup_btn");
            Assert.IsType<RoutePickupActivity>(_fixture.Device.Top);
            _fixture.Device.Home();
            _fixture.Device.TapWidget("widget_lockers_btn");
            Assert.Equal("LockerIdActivity", _fixture.Device.Top.GetType().Name);
            _fixture.Device.Home();
            _fixture.Device.TapWidget("widget_onmyway_btn");
            Assert.IsType<OnMyWayActivity>(_fixture.Device.Top);
            // No store chosen: the first store's ready delivery order.
            Assert.Equal("1", _fixture.Text("tvOrderCountValue"));
            Assert.Empty(_fixture.Device.Crashes);
        }

        [Fact]
        public void Push_ADialogInFront_ElseANotificationThatOpensItsScreen()
        {
            LogIn(_fixture, "jane@example.test", "Secret123");
            CloseDialogs(_fixture);

            Push("Pickup", "pickuprequest");
            Assert.Equal("Pickup", _fixture.Text("dialog_title"));
            _fixture.Device.Tap("dialog_default_button");
            Assert.IsType<RoutePickupActivity>(_fixture.Device.Top);

            _fixture.Device.Home();
            Push("Ready", "onmyway");
            _fixture.Device.TapNotification(1);
            Assert.IsType<OnMyWayActivity>(_fixture.Device.Top);

            LaunchLoggedOut();
            Push("Ready", "onmyway");
            _fixture.Device.TapNotification(1);
            Assert.IsType<WelcomeActivity>(_fixture.Device.Top);
            Assert.Empty(_fixture.Device.Crashes);
        }
    }
}
