using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.Json.Nodes;
using Android.Widget;
using AndroidDevice;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Android.UI.SignUp;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.AppFramework;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    /// <summary>
    /// The steps the start and login tests share: a login by email, the menu's log out,
    /// a setting switched for one test, the server out of reach.
    /// </summary>
    internal static class LoginSteps
    {
        public static AppSettings Settings => AndroidApp.Settings;

        // The launcher icon again, the app's data kept (as after the task was swiped away).
        public static void Relaunch(this DeviceFixture f)
        {
            f.Device.Reset();
            f.Device.Launch();
        }

        public static void EmailLogin(this DeviceFixture f, string email, string password, bool remember = false)
        {
            f.Launch();
            f.Device.Tap("activityWelcomeBtnLogin");
            f.Device.Tap("loginEmailButton");
            f.Device.Type("txtEmail", email);
            f.Device.Type("txtPassword", password);
            if (remember)
            {
                f.Device.Tap("cbRemeberMe");
            }
            f.Device.Tap("btnSend");
        }

        public static void LogOutFromMenu(this DeviceFixture f)
        {
            f.CloseDialogs();
            f.Device.Tap("lvMenu", ((ListView)f.Device.Find("lvMenu")).Adapter.Count - 1);
        }

        public static string Field(this DeviceFixture f, string id) => (f.Device.Find(id) as EditWithIcon)?.Text ?? f.Text(id);

        public static string CustomerID(this DeviceFixture f) => f.App.Services.Customer.GetCustomerID();

        // A setting as the build would give it (at the app instance's level); null takes the override away.
        public static void Set(this DeviceFixture f, BooleanProperty setting, bool? value)
        {
            var instance = f.App.Context.AppInstance.InstanceID.ToString();
            if (value == null)
            {
                setting.RemoveValue(ValueLevel.AppInstance, instance, "");
            }
            else
            {
                setting.SetValue(ValueLevel.AppInstance, instance, value.Value);
            }
        }

        // The API's address pointed at a closed port (nobody listens on the discard port), or back at the server.
        public static void Offline(this DeviceFixture f, bool offline)
        {
            var client = f.App.SPOTAPIClient;
            client.QRequestAPIURL = offline ? "http://127.0.0.1:9/q" : f.App.BuildInfo.APIURL + "q";
        }
    }

    [Collection(DeviceCollection.Name)]
    public class LoginTests
    {
        private readonly DeviceFixture _f;
        private Device D => _f.Device;
        private static AppSettings Settings => LoginSteps.Settings;
        private const string John = "c0000000-0000-0000-0000-000000000002";

        public LoginTests(DeviceFixture fixture)
        {
            _f = fixture;
        }

        [Fact]
        public void EmailLogin_RemembersTheCustomer_AndTheMenuLogsOut()
        {
            _f.EmailLogin("john@example.test", "Pass4567", remember: true);
            Assert.IsType<HomeActivity>(D.Top);
            Assert.Equal(John, _f.CustomerID());

            _f.LogOutFromMenu();
            Assert.IsType<LoginActivity>(D.Top);
            Assert.True(string.IsNullOrEmpty(_f.CustomerID()));
            D.Tap("loginEmailButton");
            Assert.Equal("john@example.test", _f.Field("txtEmail"));
            Assert.True(((CheckBox)D.Find("cbRemeberMe")).Checked);
            Assert.Empty(D.Crashes);
        }

        [Fact]
        public void EmailLogin_EmptyInvalidAndWrong_ShowTheAppsMessages()
        {
            var login = Settings.Views.Login;
            _f.EmailLogin("", "");
            Assert.Equal(login.EmailInvalidMessage.Value + Environment.NewLine + login.PasswordRequiredMessage.Value, D.Toasts.Last());
            D.Type("txtEmail", "john@");
            D.Type("txtPassword", "Pass4567");
            D.Tap("btnSend");
            Assert.Equal(login.EmailInvalidMessage.Value, D.Toasts.Last());
            D.Type("txtEmail", "john@example.test");
            D.Type("txtPassword", "Pass0000");
            D.Tap("btnSend");
            Assert.Equal(Settings.Views.General.AlertsErrors.LoginError.Value, _f.Text("dialog_text"));
            Assert.IsType<LoginByEmailActivity>(D.Top);
            Assert.True(string.IsNullOrEmpty(_f.CustomerID()));
        }

        [Fact]
        public void SmsLogin_TakesTheCodeTheServerSent_NotAWrongOne()
        {
            _f.Launch();
            D.Tap("activityWelcomeBtnLogin");
            D.Tap("loginPhoneButton");
            D.Tap("tv_login_step1_send_code");
            Assert.Equal(Settings.Views.General.ValidationErrors.PhoneRequiredError.Value, D.Toasts.Last());
            D.Type("et_login_step1_phone", "217555");
            D.Tap("tv_login_step1_send_code");
            Assert.Equal(Settings.Views.General.ValidationErrors.PhoneInvalidError.Value, D.Toasts.Last());
            D.Type("et_login_step1_phone", "2175550222");
            D.Tap("tv_login_step1_send_code");
            Assert.Equal(Settings.Views.Login.SendCodeSuccessMessage.Value, _f.Text("message"));
            D.Back();
            D.Tap("tv_login_step2_next");
            Assert.Equal(Settings.Views.General.ValidationErrors.ConfirmationCodeRequiredError.Value, D.Toasts.Last());
            var code = _f.Server.Outbox.Last().Split(' ').Last();
            D.Type("et_login_step2_code", code == "000000" ? "000001" : "000000");
            D.Tap("tv_login_step2_next");
            Assert.Equal(Settings.Views.General.AlertsErrors.ErrorTitle.Value, _f.Text("title"));
            D.Back();
            D.Type("et_login_step2_code", code);
            D.Tap("tv_login_step2_next");
            Assert.IsType<HomeActivity>(D.Top);
            Assert.Equal(John, _f.CustomerID());
            Assert.DoesNotContain(Settings.Views.General.AlertsErrors.OfflineAlertTitle.Value, _f.CloseDialogs());
        }

        [Fact]
        public void FacebookLogin_TheServerKnowsWhoseTokenItIs()
        {
            _f.Launch();
            D.Tap("activityWelcomeBtnLogin");
            D.Tap("loginFBButton");
            D.Answer("facebook", "fb-token-john");
            Assert.Equal(Settings.Views.Welcome.FacebookWeFoundYouMessage.Value, _f.Text("dialog_text"));
            D.Tap("dialog_active_button");
            Assert.IsType<HomeActivity>(D.Top);
            Assert.Equal(John, _f.CustomerID());
            Assert.DoesNotContain(Settings.Views.General.AlertsErrors.OfflineAlertTitle.Value, _f.CloseDialogs());
        }

        [Fact]
        public void FacebookLogin_ATokenTheServerDoesNotKnow_SignsUpWithTheProfile()
        {
            _f.Launch();
            D.Tap("activityWelcomeBtnLogin");
            D.Tap("loginFBButton");
            D.Answer("facebook", "fb-token-newcomer Mary_Ann Newman mary@example.test");
            Assert.Equal(Settings.Views.Welcome.FacebookLoginSuccessfulMessage.Value, _f.Text("dialog_text"));
            D.Tap("dialog_active_button");
            Assert.IsType<SignUpActivity>(D.Top);
            Assert.Equal(("Mary Ann", "Newman", "mary@example.test"), (_f.Field("tv_first_name"), _f.Field("tv_last_name"), _f.Field("tv_email")));

            // a profile without names or e-mail goes on to the sign-up all the same
            _f.Launch();
            D.Tap("activityWelcomeBtnLogin");
            D.Tap("loginFBButton");
            D.Answer("facebook", "fb-token-nameless");
            D.Tap("dialog_active_button");
            Assert.IsType<SignUpActivity>(D.Top);
        }

        [Fact]
        public void Fingerprint_LogsInAgainWithTheStoredCredentials_AndGuardsTheStart()
        {
            _f.Set(Settings.System.LocalAuthentication.AuthenticationRequired, true);
            D.FingerprintEnrolled = true;
            try
            {
                _f.EmailLogin("john@example.test", "Pass4567", remember: true);
                _f.LogOutFromMenu();
                D.Tap("loginEmailButton");
                D.Tap("ivTouchIcon");
                D.Answer("finger", "fail");
                Assert.IsType<LoginByEmailActivity>(D.Top);
                D.Answer("finger", "ok");
                Assert.IsType<HomeActivity>(D.Top);
                Assert.Equal(John, _f.CustomerID());

                // A start with the customer still logged in asks for the finger first.
                _f.Relaunch();
                Assert.IsType<LoginActivity>(D.Top);
                D.Tap("loginEmailButton");
                D.Tap("ivTouchIcon");
                D.Answer("finger", "ok");
                Assert.IsType<HomeActivity>(D.Top);
            }
            finally
            {
                _f.Set(Settings.System.LocalAuthentication.AuthenticationRequired, null);
                D.FingerprintEnrolled = false;
            }
        }

        [Fact]
        public void PasswordReminder_ThenANewPasswordThroughTheLink()
        {
            var john = _f.Customer(John);
            try
            {
                _f.Launch();
                D.Tap("activityWelcomeBtnLogin");
                D.Tap("loginEmailButton");
                D.Tap("btnForgot");
                D.Tap("btn_send");
                Assert.Equal(Settings.Views.Login.EmailInvalidMessage.Value, D.Toasts.Last());
                D.Type("et_email", "john@example.test");
                D.Tap("btn_send");
                Assert.Contains("john@example.test", _f.Text("dialog_text"));
                D.Tap("dialog_active_button");
                Assert.IsType<LoginByEmailActivity>(D.Top);

                // The link as mailed.
                D.Open(_f.Server.Outbox.Last().Split(' ').Last());
                Assert.IsType<LoginNewPasswordActivity>(D.Top);
                D.Type("et_password", "Fresh1234");
                D.Type("et_confirm_password", "Fresh9999");
                D.Tap("btn_send");
                Assert.Equal("Pass4567", (string)john["Password"]);
                D.Type("et_confirm_password", "Fresh1234");
                D.Tap("btn_send");
                D.Tap("dialog_active_button");
                Assert.IsType<LoginByEmailActivity>(D.Top);
                Assert.Equal("Fresh1234", (string)john["Password"]);
            }
            finally
            {
                john["Password"] = "Pass4567";
            }
        }

        [Fact]
        public void CustomerWithoutEmail_IsAskedForOne_AfterSmsLogin()
        {
            var lee = _f.Customer("c0000000-0000-0000-0000-000000000004");
            try
            {
                _f.Launch();
                D.Tap("activityWelcomeBtnLogin");
                D.Tap("loginPhoneButton");
                D.Type("et_login_step1_phone", "2175550333");
                D.Tap("tv_login_step1_send_code");
                D.Back();
                D.Type("et_login_step2_code", _f.Server.Outbox.Last().Split(' ').Last());
                D.Tap("tv_login_step2_next");
                Assert.IsType<LoginEnterEmailActivity>(D.Top);

                D.Tap("btn_login");
                Assert.Equal(Settings.Views.Login.EmailRequiredMessage.Value, D.Toasts.Last());
                D.Type("et_email", "lee@");
                D.Tap("btn_login");
                Assert.Equal(Settings.Views.Login.EmailInvalidMessage.Value, D.Toasts.Last());
                D.Type("et_email", "jane@example.test");
                D.Tap("btn_login");
                Assert.Equal("Email address is already in use", _f.Text("dialog_text"));
                D.Tap("dialog_active_button");
                D.Type("et_email", "lee@example.test");
                D.Tap("btn_login");
                Assert.IsType<HomeActivity>(D.Top);
                Assert.Equal("lee@example.test", (string)lee["EmailAddress"]);
                Assert.Empty(D.Crashes);
            }
            finally
            {
                lee["EmailAddress"] = null;
            }
        }
    }
}
