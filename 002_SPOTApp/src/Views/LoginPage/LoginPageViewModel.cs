/*
 * View model for a login page. It holds the bound credential fields and runs one login sequence
 * from LoginCommand: sign in, and if a PIN was entered, also load user settings, maybe reset the
 * store session, and reload stores. Only then does it replace the app's main page. Any failed step
 * shows a popup and stops, unless the result was cancelled, in which case it stops silently.
 */
using SPOT.App.Core;
using System;
using Xamarin.Forms;
using Command = Xamarin.Forms.Command;

namespace SPOT.App.Views.LoginPage
{
	public class LoginPageViewModel : Telerik.XamarinForms.Common.NotifyPropertyChangedBase
	{

		private string accountkey;
		private string username;
		private string email;
		private string password;
		private string loginPin;

		public Command LoginCommand { get; set; }

		public LoginPageViewModel()
		{
			// The command wraps the async method, so errors surface only as the popups shown
			// there.
			LoginCommand = new Command(async () => { await ExecuteLoginAsync(); });
			// With this cleared, the store check in the PIN path compares the principal node
			// against null unless it is set again before login.
			SPOTApp.SessionAutoRenewSPAccountNodeID = null;
		}

		public string AccountKey
		{
			get { return accountkey; }
			set
			{
				// Skipping equal values avoids raising a change notification when nothing changed.
				if (accountkey == value) return;
				accountkey = value;
				OnPropertyChanged("AccountKey");
			}
		}

		public string Username
		{
			get { return username; }
			set
			{
				if (username == value) return;
				username = value;
				OnPropertyChanged("Username");
			}
		}

		public string Email
		{
			get { return email; }
			set
			{
				if (email == value) return;
				email = value;
				OnPropertyChanged("Email");
			}
		}

		public string Password
		{
			get { return password; }
			set
			{
				if (password == value) return;
				password = value;
				OnPropertyChanged("Password");
			}
		}

		public string LoginPin
		{
			get { return loginPin; }
			set
			{
				if (loginPin == value) return;
				loginPin = value;
				OnPropertyChanged("LoginPin");
			}
		}

		private async System.Threading.Tasks.Task ExecuteLoginAsync()
		{

			// Try to log in
			var sresult = await SPOTApp.APIT.LoginUserAsync(AccountKey, Username, Password, SPOTApp.DeviceKey, SPOTApp.DeviceDetails, false, LoginPin);
			// A failed login returns before the PIN steps, so the main page is never replaced.
			if (sresult.Failed)
			{
				if (!sresult.Cancelled)
					await SPOTApp.DisplayMessageAsync("Could Not Log In", sresult.Message ?? "", new PopupAction[] { new PopupAction("Close", null) }, false);
				return;
			}

			// If we logged in with a pin, load the startup store
			if (!string.IsNullOrEmpty(LoginPin))
			{
				// Pull user settings
				var result = await SPOTApp.APIT.GetUserSettings(SPOTApp.CurrentUserInfo.UserID, CachePolicy.RefreshAndContinue, false);
				if (result.Failed)
				{
					if (!result.Cancelled)
						await SPOTApp.DisplayMessageAsync("Could Not Load user settings", result.Message ?? "", new PopupAction[] { new PopupAction("Close", null) }, false);
					return;
				}

				// If user does not have sys.cfg: allow non-associated clients, and is not already on that client, reset session
				if (!SPOTApp.CurrentUserSettings.Rights.System.AllowActivityInOtherStores && SPOTApp.SessionAutoRenewSPAccountNodeID != SPOTApp.CurrentUserInfo.PrincipalSPAccountNodeID)
				{
					// Clearing the node, the store and its settings together drops the previous
					// store session for a user not allowed in other stores.
					SPOTApp.SessionAutoRenewSPAccountNodeID = null;
					SPOTApp.CurrentSPAccountNodeID = null;
					SPOTApp.CurrentStore = null;
					SPOTApp.CurrentStoreSettings = null;
				}

				// Reload stores
				var rsresult = await SPOTApp.APIT.LoadStores(true);
				if (rsresult.Failed)
				{
					// A licensing failure is recognised only by the "valid license" substring. The
					// license is then cleared both in memory and through the backup handler.
					if (rsresult.Message?.Contains("valid license") == true)
					{
						SPOTApp.AppLicense = null;
						SPOTApp.LicenseBackupHandler?.SaveLicense(null);
						await SPOTApp.DisplayMessageAsync("License No Longer Valid",
							"The license for this device is no longer valid. Please log in, and select a new licensing option.",
							new PopupAction[] { new PopupAction("Close", () => { }) }, false);
					}
					else
						await SPOTApp.DisplayMessageAsync("Could Not Log In", rsresult.Message ?? "", new PopupAction[] { new PopupAction("Close", null) }, false);
					// Any store-load failure leaves the login page in place.
					return;
				}
			}

			// Start our app
			Application.Current.MainPage = new MainPage();
		}
	}
}
