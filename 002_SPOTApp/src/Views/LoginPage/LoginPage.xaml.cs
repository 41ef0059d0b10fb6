/*
 * Shows the login screen and prefills it from the last login record, stored as JSON under
 * "LastLoginInfo" in the local DB. The constructor reads that record, sets the app's current
 * device name from it, and copies the account key into the view model. When the page is created
 * with autoLogin and a record exists, the stored credentials are kept and the login command runs
 * each time the page appears. Without a record, the API session is cleared instead.
 */
using Newtonsoft.Json;
using Plugin.DeviceInfo;
using Rg.Plugins.Popup.Services;
using SPOT.App.Core;
using SPOT.App.ViewModels;
using System;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.AndroidSpecific;
namespace SPOT.App.Views.LoginPage
{
    public partial class LoginPage : ContentPage
    {
        /// <summary>
        /// Only set when a stored record exists, so without one it stays false and Login does
        /// nothing.
        /// </summary>
        bool AutoLogin;
        LoginInfo AutoLoginInfo = null;
        /// <summary>
        /// Used only to read Name out of the JSON string held in LoginInfo.DeviceInfo.
        /// </summary>
        private class DeviceInfo
        {
            public string Name { get; set; }
            public string Manufacturer { get; set; }
            public string Model { get; set; }
            public string Version { get; set; }
        }
        public LoginPage(bool autoLogin = false)
        {
            InitializeComponent();

            Xamarin.Forms.Application.Current.On<Android>().UseWindowSoftInputModeAdjust(WindowSoftInputModeAdjust.Resize);

            LoginPageViewModel pageViewModel = new LoginPageViewModel();
            this.BindingContext = pageViewModel;
            DBResult lastLoginInfoResult = SPOTApp.DB.GetValue("LastLoginInfo");
            if (lastLoginInfoResult.Status == DBResultStatus.Success)
            {
                LoginInfo loginInfo = JsonConvert.DeserializeObject<LoginInfo>(lastLoginInfoResult.Result);
                // DeviceInfo is JSON nested inside the record, so it needs a second
                // deserialization.
                SPOTApp.CurrentDeviceName = JsonConvert.DeserializeObject<DeviceInfo>(loginInfo.DeviceInfo).Name;

                AutoLoginInfo = loginInfo;
                pageViewModel.AccountKey = loginInfo.AccountKey;
                AutoLogin = autoLogin;
                // Without autoLogin, only the account key is prefilled.
                if (autoLogin == true)
                {
                    pageViewModel.Username = loginInfo.UserName;
                    pageViewModel.Password = loginInfo.Password;
                    pageViewModel.LoginPin = loginInfo.LoginPin;
                }
            }
            else
            {
                SPOTApp.APIT.ClearSession();
            }
        }

        public void Login()
        {
            if (AutoLogin == true)
            {
                LoginPageViewModel vm = this.BindingContext as LoginPageViewModel;
                if (AutoLoginInfo != null)
                {
                    // Reassigned on every call, so each attempt uses the stored record rather than
                    // whatever the view model currently holds.
                    vm.AccountKey = AutoLoginInfo.AccountKey;
                    vm.Username = AutoLoginInfo.UserName;
                    vm.Password = AutoLoginInfo.Password;
                    vm.LoginPin = AutoLoginInfo.LoginPin;
                }

                vm.LoginCommand.Execute(null);
            }
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            NavigationPage.SetHasNavigationBar(this, false);
            if (PopupNavigation.Instance.PopupStack.Count > 0)
            {
                //Make sure all popups are closed
                var _ = PopupNavigation.Instance.PopAllAsync(false);
            }
            Login();
        }
    }
}
