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

        private void Push(string title, string action) => _fixture.Device.Push(new Dictionary<string, string>
        {
            ["gcm.notification.title"] = title, ["gcm.notification.body"] = "Come and see", ["velrenia_action"] = action
        });

        [Fact]
        public void Home_GreetsTheCustomer_AndOffersToScheduleTheDeliveryOfReadyOrders()
        {
            _fixture.LogIn("jane@example.test", "Secret123");

            Assert.Contains("Jane", _fixture.Device.Run(() => _fixture.Device.Top.FindViewById<global::Android.Widget.TextView>(Resource.Id.welcomeCaption).Text));
            _fixture.DialogOnTop("Orders ready");
            Assert.Equal("Orders ready", _fixture.Text("dialog_title"));
            _fixture.Device.Tap("dialog_active_button");
            Assert.IsType<RoutePickupActivity>(_fixture.Device.Top);
            Assert.Equal("Route Delivery Request", _fixture.Text("header_app_title"));
            Assert.Empty(_fixture.Device.Crashes);
        }

        [Fact]
        public void Menu_EachItemOpensItsScreen()
        {
            _fixture.LogIn("jane@example.test", "Secret123");
            _fixture.CloseDialogs();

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

            // home started for a shortcut's action opens that action's screen
            _fixture.Device.Run(() => _fixture.Device.Top.StartActivity(new global::Android.Content.Intent(_fixture.Device.Top, typeof(HomeActivity)).SetAction("DeliveryAction")));
            _fixture.Device.Settle();
            Assert.IsType<RoutePickupActivity>(_fixture.Device.Top);
        }

        [Fact]
        public void UnpaidLockerOrder_PayNowPaysIt_AndShowsTheReadyOrders()
        {
            _fixture.LogIn("jane@example.test", "Secret123");
            _fixture.DialogOnTop("Unpaid Orders Ready");

            _fixture.Restoring(() =>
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
            _fixture.LogIn("jane@example.test", "Secret123");
            _fixture.DialogOnTop("Unpaid Orders Ready");

            _fixture.Restoring(() =>
            {
                foreach (var card in _fixture.Customer("jane@example.test")["CreditCards"].AsArray())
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
            _fixture.LogIn("john@example.test", "Pass4567");

            _fixture.DialogOnTop(AndroidApp.Settings.Views.General.AlertsErrors.ErrorTitle.Value);
            Assert.Equal(AndroidApp.Settings.Views.Menu.CCOFExpiredWarning.Value, _fixture.Text("dialog_text"));
            _fixture.Device.Tap("dialog_active_button");
            Assert.Equal("CreditCardActivity", _fixture.Device.Top.GetType().Name);
        }

        [Fact]
        public void Widget_ButtonsOpenTheirScreens()
        {
            _fixture.Launch();
            _fixture.Device.Home();
            _fixture.Device.UpdateWidget();
            _fixture.Device.RunJobs();
            _fixture.Device.TapWidget("widget_login_btn");
            Assert.IsType<LoginActivity>(_fixture.Device.Top);

            _fixture.LogIn("jane@example.test", "Secret123");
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
            _fixture.LogIn("jane@example.test", "Secret123");
            _fixture.CloseDialogs();

            Push("Pickup", "pickuprequest");
            Assert.Equal("Pickup", _fixture.Text("dialog_title"));
            _fixture.Device.Tap("dialog_default_button");
            Assert.IsType<RoutePickupActivity>(_fixture.Device.Top);

            _fixture.Device.Home();
            Push("Ready", "onmyway");
            _fixture.Device.TapNotification(1);
            Assert.IsType<OnMyWayActivity>(_fixture.Device.Top);

            _fixture.Launch();
            Push("Ready", "onmyway");
            _fixture.Device.TapNotification(1);
            Assert.IsType<WelcomeActivity>(_fixture.Device.Top);
            Assert.Empty(_fixture.Device.Crashes);
        }
    }
}
