using System.Linq;
using System.Threading.Tasks;
using SPOT.App.Core;
using SPOT.App.Views;
using SPOT.App.Views.Licensing;
using SPOT.App.Views.LoginPage;
using SPOT.App.Views.PIN;
using Xunit;

namespace SPOT.App.Tests
{
    public class StartAndLoginTests
    {
        [Fact]
        public async Task App_StartsOnTheLoginPage()
        {
            using var host = await AppHost.StartAsync();

            Assert.IsType<LoginPage>(host.App.MainPage);
            Assert.Equal(DBResultStatus.Success, SPOTApp.DB.GetValue("LastRunDate").Status);
            Assert.Equal(SPOTApp.DeviceKey, host.Secure[SPOTApp.DeviceIdKey]);
        }

        [Fact]
        public async Task Login_GoesToTheLicensePage_WhichTheServerRefuses_AndBackToLogin()
        {
            using var host = await AppHost.StartAsync();
            var vm = (LoginPageViewModel)host.App.MainPage.BindingContext;
            vm.AccountKey = AppHost.AccountKey;
            vm.Username = "ann";
            vm.Password = "Counter1";
            vm.LoginCommand.Execute(null);

            await AppHost.Until(() => host.Top is LicensePage);
            Assert.IsType<MainPage>(host.App.MainPage);
            Assert.Contains("not licensed", await host.Popup("License Check"));
            Assert.Null(SPOTApp.AppLicense);
            Assert.Equal(DBResultStatus.Success, SPOTApp.DB.GetValue<LoginInfo>("LastLoginInfo").Status);

            await host.Answer("License Check", "Close");
            Assert.IsType<LoginPage>(host.App.MainPage);
        }

        [Fact]
        public async Task Login_WithAWrongPassword_StaysOnTheLoginPage()
        {
            using var host = await AppHost.StartAsync();
            var vm = (LoginPageViewModel)host.App.MainPage.BindingContext;
            vm.AccountKey = AppHost.AccountKey;
            vm.Username = "ann";
            vm.Password = "wrong";
            vm.LoginCommand.Execute(null);

            Assert.Equal("Login failed.", await host.Popup("Could Not Log In"));
            Assert.IsType<LoginPage>(host.App.MainPage);
        }

        [Fact]
        public async Task PinLogin_ThenStore_ShowsTheMenu_AndAWrongPinIsRefused()
        {
            using var host = await AppHost.StartAsync();
            var pinPage = await host.LoginBehindLicenseAsync();

            AppHost.EnterPin(pinPage, "9999");
            Assert.Equal("Login failed.", await host.Popup("Could Not Log In"));
            Assert.Equal("", AppHost.Named<Telerik.XamarinForms.Input.RadEntry>(pinPage, "PINInput").Text);
            await host.Answer("Could Not Log In", "Close");

            AppHost.EnterPin(pinPage, "1234");
            await AppHost.Until(() => host.Top is ItemsPage items && items.Title == "Select Store");
            await host.Select("2 - Lakeside");
            await AppHost.Until(() => host.Top is ItemsPage items && items.Title == "Store 2");
            Assert.Equal("LAKE", SPOTApp.CurrentStore.NodeMnemonic);
            Assert.Equal(SPOTApp.CurrentStore.InstanceID, SPOTApp.SessionAutoRenewSPAccountNodeID);
            Assert.Equal("1234", SPOTApp.DB.GetValue<LoginInfo>("LastLoginInfo").Result.LoginPin);
        }

        [Fact]
        public async Task PinLogin_OfAUserBoundToHisStore_GoesStraightToItsMenu()
        {
            using var host = await AppHost.StartAsync();
            AppHost.EnterPin(await host.LoginBehindLicenseAsync("bo", "Counter2"), "5678");

            await AppHost.Until(() => host.Top is ItemsPage items && items.Title == "Store 2");
            Assert.Equal("Lakeside", SPOTApp.CurrentStore.Name);
        }

        [Fact]
        public async Task Menu_OffersEachAction_AndLogoutReturnsToThePinPageForTheNextUser()
        {
            using var host = await AppHost.StartAsync();
            var shell = await host.LoginToMenuAsync();
            var menu = (Xamarin.Forms.ListView)((Xamarin.Forms.ContentPage)shell.Flyout).Content;
            Assert.Equal(new[] { "Rack Orders", "Processing Step", "Scan Inventory", "HSL Photo", "Change Store", "Settings", "About", "Logout" },
                menu.ItemsSource.Cast<SelectionItem>().Select(i => i.Text));

            menu.SelectedItem = menu.ItemsSource.Cast<SelectionItem>().Last();
            await AppHost.Until(() => host.Top is LoginWithPINPage);
            Assert.Same(shell, host.App.MainPage);
            Assert.Equal("", SPOTApp.DB.GetValue<LoginInfo>("LastLoginInfo").Result.LoginPin);
        }

        [Fact]
        public async Task LicenseChoice_ThenDeviceName_ActivationRefusedByTheServer_GoesBackToTheLicensePage()
        {
            using var host = await AppHost.StartAsync();
            await host.LoginBehindLicenseAsync();
            SPOTApp.AppLicense = null;
            var license = new APITChannel.LicenseInfo { LicenseType = "P", LicenseQuantity = 1, AssignedQuantity = 1, LicenseStatus = "A" };
            host.App.MainPage = new LicenseInfoPage(new LicenseInfoPageModel
            {
                Title = "New License",
                Information = new System.Collections.ObjectModel.ObservableCollection<string> { "All features are unlocked" },
                NextCommand = new Xamarin.Forms.Command(() => host.App.MainPage = new EnterPhoneNamePage(license))
            });

            AppHost.Click(host.App.MainPage, "confirm");
            var naming = host.App.MainPage;
            Assert.IsType<EnterPhoneNamePage>(naming);
            AppHost.Type(naming, "DeviceNameText", "Counter 1");
            AppHost.Click(naming, "saveButton");

            Assert.Contains("not licensed", await host.Popup("Unable to purchase license"));
            Assert.Equal("Counter 1", SPOTApp.CurrentDeviceName);
            await host.Answer("Unable to purchase license", "Close");
            Assert.IsType<LicensePage>(host.App.MainPage);
            Assert.Null(SPOTApp.AppLicense);
        }
    }
}
