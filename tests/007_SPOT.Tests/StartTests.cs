using System;
using Android.Widget;
using AndroidDevice;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Franchise;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.Intro;
using SPOT.Mobile.Client.Android.UI.Login;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    [Collection(DeviceCollection.Name)]
    public class StartTests
    {
        private readonly DeviceFixture _fixture;
        private Device D => _fixture.Device;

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

        [Fact]
        public void LoggedInCustomer_StartsAtHome_AndAfterLogoutAtLogin()
        {
            _fixture.EmailLogin("jane@example.test", "Secret123", remember: true);
            _fixture.Relaunch();
            Assert.IsType<HomeActivity>(D.Top);

            _fixture.LogOutFromMenu();
            _fixture.Relaunch();
            Assert.IsType<LoginActivity>(D.Top);
        }

        [Fact]
        public void Settings_AreLoadedFromTheServerAgainAfter24Hours()
        {
            var context = global::Android.App.Application.Context;
            var now = DateTimeOffset.Now.ToUnixTimeSeconds();
            context.SetSettingsTimestampKey(now - 3600);
            _fixture.Launch();
            Assert.Equal(now - 3600, context.GetSettingsTimestampKey());

            context.SetSettingsTimestampKey(now - 90000);
            _fixture.Launch();
            Assert.InRange(context.GetSettingsTimestampKey(), now, now + 600);
            Assert.IsType<WelcomeActivity>(D.Top);
        }

        [Fact]
        public void Offline_TheSplashShowsItsValuesAndTheOfflineDialog_RetryGoesOn()
        {
            _fixture.Launch();
            global::Android.App.Application.Context.SetSettingsTimestampKey(0);
            _fixture.Offline(true);
            try
            {
                _fixture.Relaunch();
                Assert.IsType<QuickSplashActivity>(D.Top);
                Assert.Equal("VELRENIA", D.Run(() => D.Top.FindViewById<TextView>(2131231080).Text));
                Assert.Equal(LoginSteps.Settings.Views.General.AlertsErrors.OfflineAlertTitle.Value, _fixture.Text("dialog_title"));
            }
            finally
            {
                _fixture.Offline(false);
            }
            D.Tap("dialog_active_button");
            Assert.IsType<WelcomeActivity>(D.Top);
        }

        [Fact]
        public void ContainerApp_OpensTheFranchiseList_AndConnectsToTheChosenStore()
        {
            var app = _fixture.App;
            var clearent = app.ClearentAPIClient.APIRootURL;
            _fixture.Set(LoginSteps.Settings.System.Franchise.FranchiseIsContainerApp, true);
            try
            {
                _fixture.Launch();
                Assert.IsType<FranchiseActivity>(D.Top);
                D.Back();
                Assert.Contains("[1] storeName \"Lakeside\"", _fixture.Screen);
                D.Tap("lvFranchiseStores", 1);
                D.Tap("btnFranchiseConnect");
                D.Tap("dialog_active_button");
                Assert.Equal("LAKE", D.Run(() => app.Services.MetaStore.GetMetastoreCache().ConstituentAppInstanceLexicalKey));
                Assert.IsType<WelcomeActivity>(D.Top);
            }
            finally
            {
                D.Run(() => app.Services.MetaStore.ClearMetastoreCache());
                app.ResetSettings();
                app.InitializeSettings();
                app.InitializeAPIClients();
                app.ClearentAPIClient.APIRootURL = clearent;
            }
        }
    }
}
