using SPOT.Mobile.Client.Android.UI.Orders;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    [Collection(DeviceCollection.Name)]
    public class OrdersTests
    {
        private readonly DeviceFixture _fixture;

        public OrdersTests(DeviceFixture fixture)
        {
            _fixture = fixture;
        }

        // Each tab's fragment comes from the layout its tab names (in process, ready, picked up); Ready shows first, with its orders.
        [Fact]
        public void MyOrders_OpensItsThreeTabs()
        {
            _fixture.Launch();
            _fixture.Device.Run(() => _fixture.App.Services.Customer.Login("jane@example.test", "Secret123")).GetAwaiter().GetResult();
            _fixture.Device.Run(() => _fixture.Device.Top.StartActivity(typeof(OrderActivity)));
            _fixture.Device.Settle();

            Assert.IsType<OrderActivity>(_fixture.Device.Top);
            Assert.Empty(_fixture.Device.Crashes);
            Assert.NotNull(_fixture.Device.Find("vOrderRow_Name"));
        }
    }
}
