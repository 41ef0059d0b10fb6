/*
 * Drives a PIN login screen: digit buttons, backspace, clear and the numeric keyboard edit
 * PINInput, and Enter or Completed runs LoginWithPIN. Login happens in a fixed order: log in with
 * the stored credentials plus the PIN, then load user settings, then load stores, then show the
 * main page. Each step stops the sequence on failure. The constructor also shows a trial or
 * limited-license banner, and the hardware back button is swallowed.
 */
using System;
using System.Threading.Tasks;
using SPOT.App.Core;
using SPOT.App.ViewModels;
using Telerik.XamarinForms.Input;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace SPOT.App.Views.PIN
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class LoginWithPINPage : ContentPage
    {
        public LoginWithPINPage()
        {
            InitializeComponent();

            // Each digit button appends its digit to whatever is already typed, so pressing 1, 2,
            // 3 gives "123".
            X0.Clicked += (s, e) => InputText("0");
            X1.Clicked += (s, e) => InputText("1");
            X2.Clicked += (s, e) => InputText("2");
            X3.Clicked += (s, e) => InputText("3");
            X4.Clicked += (s, e) => InputText("4");
            X5.Clicked += (s, e) => InputText("5");
            X6.Clicked += (s, e) => InputText("6");
            X7.Clicked += (s, e) => InputText("7");
            X8.Clicked += (s, e) => InputText("8");
            X9.Clicked += (s, e) => InputText("9");
            PINInput.Keyboard = Keyboard.Numeric;

            ClearButton.Clicked += (s, e) => PINInput.Text = string.Empty;
            BackspaceButton.Clicked += (s, e) =>
            {
                // The guard keeps Substring from getting a length of -1 on an empty PIN.
                if(!string.IsNullOrEmpty(PINInput.Text))
                {
                    PINInput.Text = PINInput.Text.Substring(0, PINInput.Text.Length - 1);
                }
            };
            // The keyboard's Completed event and EnterButton both start the same login, so either
            // path behaves the same.
            PINInput.Completed += async (s, e) => await LoginWithPIN();
            EnterButton.Clicked += async (s, e) => await LoginWithPIN();

            // UpdateLicenseInfo is async void, so the constructor returns before the activation
            // date has been read or stored.
            UpdateLicenseInfo();
        }

        //UPDATE LICENSE INFO
        private async void UpdateLicenseInfo()
        {
            // For a "T" license, days left is MaximumDurationDays minus whole days since the
            // stored activation date. For example, 30 maximum days with activation 12.5 days ago
            // gives Days = 12, so 18 days are left.
            if (SPOTApp.AppLicense?.LicenseType == "T")
            {
                DateTime DateOfInitialLaunch = DateTime.Now;

                var activationResult = SPOTApp.DB.GetValue<DateTime>("LicenseActivation");

                // Any status other than Success counts as the first launch: today is stored, and
                // the banner shows the full duration.
                if (activationResult.Status != DBResultStatus.Success)
                {
                    await SPOTApp.DB.SetValueAsync<DateTime>("LicenseActivation", DateTime.Now);
                }
                else
                {
                    DateOfInitialLaunch = activationResult.Result;
                }

                Messagelabel.Text = $"You have {SPOTApp.AppLicense.MaximumDurationDays - DateTime.Now.Subtract(DateOfInitialLaunch).Days} days left on your trial period.";
                LicenseActionLabel.Text = $"Click here to buy a license.";
                InfoFrame.IsVisible = true;
            }
            else if (SPOTApp.AppLicense?.LicenseType == "R")
            {
                Messagelabel.Text = $"You are currently using the limited license.";
                LicenseActionLabel.Text = $"To access all features click here to upgrade";
                InfoFrame.IsVisible = true;
            }
            else
            {
                // With no license, or any type other than "T" or "R", the banner is hidden.
                InfoFrame.IsVisible = false;
            }
        }

        //ENTER PIN
        private void InputText(string value)
        {
            PINInput.Text += value;
        }

        private async Task LoginWithPIN()
        {
            if (string.IsNullOrEmpty(PINInput.Text))
            {
                return;
            }

            //LOG IN
            var loginInfo = SPOTApp.APIT.CurrentLoginInfo;
            // Only the PIN comes from this page; the account key, user name, password and device
            // details are reused from CurrentLoginInfo.
            var loginResult = await SPOTApp.APIT.LoginUserAsync(loginInfo.AccountKey, loginInfo.UserName, loginInfo.Password, loginInfo.DeviceKey, loginInfo.DeviceInfo, false, PINInput.Text);

            if (loginResult.Failed)
            {
                // A cancelled result returns silently and keeps the PIN. Other failures clear the
                // PIN before showing the message.
                if(!loginResult.Cancelled)
                {
                    PINInput.Text = string.Empty;
                    await SPOTApp.DisplayMessageAsync("Could Not Log In", loginResult.Message ?? "", new PopupAction[] { new PopupAction("Close", null) }, false);
                }
                return;
            }

            //LOAD USER SETTINGS
            var userSettingsResult = await SPOTApp.APIT.GetUserSettings(SPOTApp.CurrentUserInfo.UserID);

            if (userSettingsResult.Failed)
            {
                if(!userSettingsResult.Cancelled)
                {
                    await SPOTApp.DisplayMessageAsync("Could Not Load user settings", userSettingsResult.Message ?? "", new PopupAction[] { new PopupAction("Close", null) }, false);
                }
                return;
            }

            //LOAD STORES
            if (!SPOTApp.CurrentUserSettings.Rights.System.AllowActivityInOtherStores &&
                (SPOTApp.SessionAutoRenewSPAccountNodeID != SPOTApp.CurrentUserInfo.PrincipalSPAccountNodeID))
            {
                SPOTApp.SessionAutoRenewSPAccountNodeID = null;
                SPOTApp.CurrentSPAccountNodeID = null;
                SPOTApp.CurrentStore = null;
                SPOTApp.CurrentStoreSettings = null;
            }
            var result = await SPOTApp.APIT.LoadStores();

            if (result.Failed)
            {
                // A license failure is detected only by the text "valid license" in the message.
                // The stored license and its backup are cleared, and Close returns to LoginPage.
                if (result.Message?.Contains("valid license") == true)
                {
                    SPOTApp.AppLicense = null;
                    SPOTApp.LicenseBackupHandler?.SaveLicense(null);
                    await SPOTApp.DisplayMessageAsync("License No Longer Valid", "The license for this device is no longer valid. Please log in, and select a new licensing option.", new PopupAction[] { new PopupAction("Close", () => Application.Current.MainPage = new LoginPage.LoginPage(false)) }, false);
                }
                else
                {
                    await SPOTApp.DisplayMessageAsync("Could Not Log In", result.Message ?? "", new PopupAction[] { new PopupAction("Close", null) }, false);
                }
                return;
            }

            //ENTER APP
            InvokeMainPage();
        }

        /// <summary>
        /// On first entry a new MainPage is created; otherwise the existing MainPage navigates
        /// according to the current state.
        /// </summary>
        private void InvokeMainPage()
        {
            if (Application.Current.MainPage == null)
            {
                Application.Current.MainPage = new MainPage();
            }
            else
            {
                (Application.Current.MainPage as MainPage).NavigateBasedOnCurrentState();
            }
        }

        protected override bool OnBackButtonPressed()
        {
            // Returning true consumes the back press, so the user cannot leave the PIN screen this
            // way.
            return true;
        }

        private async void LicenseAction_Tapped(object sender, EventArgs e)
        {
            // The license page opens only after RegisterDeviceLicense has completed and AppLicense
            // has been cleared.
            await SPOTApp.APIT.RegisterDeviceLicense(SPOTApp.AppLicense.LicenseType, "V");
            SPOTApp.AppLicense = null;
            Application.Current.MainPage = new Licensing.LicensePage();
        }
    }
}
