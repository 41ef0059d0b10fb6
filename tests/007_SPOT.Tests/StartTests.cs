using AndroidDevice;
using SPOT.Mobile.Client.Android.UI.Login;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    [Collection(DeviceCollection.Name)]
    public class StartTests
    {
        private readonly DeviceFixture _fixture;

        public StartTests(DeviceFixture fixture)
        {
            _fixture = fixture;
        }

        [Fact]
        public void FirstRun_SplashLoadsSettingsAndShowsWelcome()
        {
            _fixture.Launch();

            Assert.IsType<WelcomeActivity>(_fixture.Device.Top);
            Assert.Empty(_fixture.Device.Crashes);
        }
    }
}
