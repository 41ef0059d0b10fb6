/*
 * Lets the user confirm or edit a device name and then activates the given license on this device.
 * The page model's name starts as the stored device name, or the platform's device name if none is
 * stored. Its next command drives the activation. If every purchased seat is already assigned, the
 * command first buys one more seat from the license store, then registers the device. A failure in
 * either step shows a popup whose Close button returns to the license page. On success the license
 * is kept in app state, backed up, and its activation time saved before the main page is shown.
 */
namespace SPOT.App.Views.Licensing;

using System;
using Plugin.DeviceInfo;
using SPOT.App.Core;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class EnterPhoneNamePage : ContentPage
{
	public EnterPhoneNamePage(APITChannel.LicenseInfo license)
	{
		InitializeComponent();

		this.BindingContext = new EnterPhoneNamePageModel()
        {
            PhoneName = string.IsNullOrEmpty(SPOTApp.CurrentDeviceName) ? CrossDeviceInfo.Current.DeviceName : SPOTApp.CurrentDeviceName,
            NextCommand = new Command(async() => 
            {
                // The name comes from the text box rather than the model, and it is stored before
                // any server call, so it is kept even if activation then fails.
                SPOTApp.CurrentDeviceName = DeviceNameText.Text;

                // save to License Store
                if (license.LicenseQuantity <= license.AssignedQuantity)
                {
                    // The login PIN is blanked only for the store call. The restore line runs only
                    // if that await completes without throwing.
                    var tempPin = SPOTApp.APIT.CurrentLoginInfo.LoginPin;
                    SPOTApp.APIT.CurrentLoginInfo.LoginPin = string.Empty;

                    var storeResult = await SPOTApp.APIT.SaveToLicenseStore(license.LicenseType, 1, "+");

                    SPOTApp.APIT.CurrentLoginInfo.LoginPin = tempPin;

                    var error = string.Empty;
                    // An exception takes precedence over the failed flag. In both cases an empty
                    // message falls back to a fixed text.
                    if (storeResult.Exception != null)
                    {
                        error = storeResult.Exception.Message;
                        if (string.IsNullOrEmpty(error))
                            error = "Error purchasing license";
                    }
                    else if (storeResult.Failed)
                    {
                        error = storeResult.Message;
                        if (string.IsNullOrEmpty(error))
                            error = "Error purchasing license";
                    }

                    if (!string.IsNullOrEmpty(error))
                    {
                        var extraInstructions = string.Empty;
                        // Only errors mentioning license management get the extra instruction. The
                        // format string then closes the sentence with a final period.
                        if (error.Contains("license management"))
                        {
                            extraInstructions = ". The user should be logged out, where you may log in with a new user with the required rights (System Rights > Manage Licenses)";
                        }

                        await SPOTApp.DisplayMessageAsync("Unable to purchase license", $"{error}{extraInstructions}.", new[] { new PopupAction("Close", () =>
                        {
                            Application.Current!.MainPage = new LicensePage();
                        }) }, isDismissable: true);
                        // Returning here leaves the device unregistered. Navigation happens only
                        // when the user picks Close.
                        return;
                    }
                }

                // register device license
                var registerResult = await SPOTApp.APIT.RegisterDeviceLicense(license.LicenseType, "A");

                var errorMsg = string.Empty;
                if (registerResult.Exception != null)
                {
                    errorMsg = registerResult.Exception.Message;
                    if (string.IsNullOrEmpty(errorMsg))
                        errorMsg = "Error registering license";
                }
                else if (registerResult.Failed)
                {
                    errorMsg = registerResult.Message;
                    if (string.IsNullOrEmpty(errorMsg))
                        errorMsg = "Error registering license";
                }

                if (!string.IsNullOrEmpty(errorMsg))
                {
                    await SPOTApp.DisplayMessageAsync("Unable to register license", errorMsg, new[] { new PopupAction("Close", () =>
                    {
                        Application.Current!.MainPage = new LicensePage();
                    }) }, isDismissable: true);
                    return;
                }

                SPOTApp.AppLicense = license;
                SPOTApp.LicenseBackupHandler?.SaveLicense(license);
                // Stored in local time, since DateTime.Now is used.
                await SPOTApp.DB.SetValueAsync("LicenseActivation", DateTime.Now);
                // The main page replaces this page only after the user picks OK.
                await SPOTApp.DisplayInfoMessage("Device Activated", SPOTApp.LicensingTextElements.ElementValue(license.LicenseType, "PURCHASE.ACTIVATED", "Thank you. You have successfully activated your license"), 
                    new[] { new PopupAction("OK", () =>
                    {
                        Application.Current!.MainPage = new MainPage();
                    }) });
            })
        };
    }
}
