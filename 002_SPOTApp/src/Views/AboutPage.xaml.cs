/*
 * Wires the About page's buttons in the constructor to diagnostics, an external link, licence
 * revocation, logout and a full local-database wipe, all acting on static state held by
 * SYTANORApp. Logout and database clearing both end by replacing Application.Current.MainPage with
 * a new LoginPage, which discards the current page stack. ClearDatabase and ShowDiagnostics are
 * private helpers reached only through button handlers, and their results are shown to the user
 * through SYTANORApp popups.
 */
using System;
using System.Threading.Tasks;
using Plugin.DeviceInfo;
using SPOT.App.Core;
using Telerik.XamarinForms.Input;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using SYTANORApp = SPOT.App.Core.SPOTApp;

namespace SPOT.App.Views
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class AboutPage : ContentPage
    {
        public AboutPage()
        {
            // Must run before any named control such as HomePageButton is used, since those fields
            // are assigned by the XAML load.
            InitializeComponent();
            Title = "About Connect";

            var titleTapped = new TapGestureRecognizer { NumberOfTapsRequired = 1 };
            titleTapped.Tapped += async (s, e) =>
            {
                await SYTANORApp.DisplayMessageAsync("Select Barcode Library", "TESTING - Please select a barcode library to test (ScanBot does nothing yet)",
                    new PopupAction[] {
                        new PopupAction("Scandit", () => { SYTANORApp.BarcodeScanningProvider = BarcodeScanningProvider.Scandit; }),
                        new PopupAction("ZXing", () => { SYTANORApp.BarcodeScanningProvider = BarcodeScanningProvider.ZXing; })
                    });
            };

            HomePageButton.Clicked += async (s, e) =>
            {
                await DeviceServices.Current.OpenAsync("https://www.vendor-home.example");
            };

            DiagnosticsButton.Clicked += async (s, e) =>
            {
                await ShowDiagnostics();
            };

            // The revoke button is shown only when a licence exists and its type is not the
            // literal "-"; its click handler is attached only in this branch.
            if (SYTANORApp.AppLicense != null && SYTANORApp.AppLicense.LicenseType != "-")
            {
                RevokeLicenseButton.IsVisible = true;
                RevokeLicenseButton.Clicked += async (s, e) =>
                {
                    // Relies on the main page being a MainPage, and passes the RevokeLicense menu
                    // entry as its int enum value.
                    await (Application.Current.MainPage as MainPage).NavigateFromMenuAsync((int)MainPageItem.RevokeLicense);
                };
            }
            else
            {
                RevokeLicenseButton.IsVisible = false;
            }

            LogoutButton.Clicked += async (s, e) =>
            {
                // Only the stored PIN is blanked, so the rest of the saved login record stays. If
                // the read does not succeed, nothing is written, but the licence and page are
                // still reset below.
                var getResult = SYTANORApp.DB.GetValue<LoginInfo>("LastLoginInfo");
                if (getResult.Status == DBResultStatus.Success)
                {
                    var info = getResult.Result;
                    info.LoginPin = string.Empty;
                    await SYTANORApp.DB.SetValueAsync("LastLoginInfo", info);

                    // Also clears the in-memory copy so the running session does not keep the old
                    // PIN.
                    if (SYTANORApp.APIT.CurrentLoginInfo != null)
                    {
                        SYTANORApp.APIT.CurrentLoginInfo.LoginPin = string.Empty;
                    }
                }

                SYTANORApp.AppLicense = null;
                // Passes null to SaveLicense so the backup is updated along with the cleared
                // in-memory licence; the call is skipped when no handler is set.
                SYTANORApp.LicenseBackupHandler?.SaveLicense(null);

                Application.Current.MainPage = new LoginPage.LoginPage(false);
            };

            ClearDatabaseButton.Clicked += async (s, e) =>
            {
                // The Cancel action is null, so the database is cleared only when the first option
                // is chosen.
                await SYTANORApp.DisplayMessageAsync("Clear Database?", "Clearing the local database will reset the app and log you out. Continue?",
                    new PopupAction[]
                    {
                        new PopupAction("Yes - Clear and Log out", async () => await ClearDatabase()),
                        new PopupAction("Cancel", null)
                    });
            };
        }

        private async Task ClearDatabase()
        {
            var result = SYTANORApp.DB.ClearAllValues();
            // Only Success and Error are handled; any other status shows no message and leaves the
            // current page in place.
            switch (result.Status)
            {
                case DBResultStatus.Success:
                    await SYTANORApp.DisplayMessageAsync("Database Cleared", "The database is now cleared and you will be logged out",
                        new PopupAction[] {
                            new PopupAction("Close", () => {
                                Application.Current.MainPage = new LoginPage.LoginPage(false);
                            })
                        });
                    break;
                case DBResultStatus.Error:
                    // Even on failure, closing the popup sends the user to the login page,
                    // matching the success path.
                    await SYTANORApp.DisplayMessageAsync("Error", "The database could not be cleared", new PopupAction[]
                    {
                        new PopupAction("Close", () => {
                            Application.Current.MainPage = new LoginPage.LoginPage(false);
                        })
                    }, true);
                    break;
            }
        }

        private async Task ShowDiagnostics()
        {
            // Any exception thrown while reading device details or building the text is caught and
            // its message shown in a second popup.
            try
            {
                var di = CrossDeviceInfo.Current;

                var info = new System.Text.StringBuilder();
                info.AppendLine($"Manufacturer: {di.Manufacturer}");
                info.AppendLine($"Device: {di.DeviceName}");
                info.AppendLine($"Device Version: {di.Version}");
                info.AppendLine($"Device ID: {di.Id}");
                info.AppendLine($"Connect Version: {SYTANORApp.Version}");
                info.AppendLine($"Release Date: {SYTANORApp.VersionDateString}");

                await SYTANORApp.DisplayMessageCloseNoAction("Diagnostic Info", info.ToString());
            }
            catch (Exception x)
            {
                await SYTANORApp.DisplayMessageCloseNoAction("Diagnostic Error", $"An error occurred while trying to retrieve diagnostics (ironic isn't it?)\r\n\r\n{x.Message}");
            }
        }
    }
}
