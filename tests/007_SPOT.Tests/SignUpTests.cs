using System.Linq;
using System.Text.Json.Nodes;
using Android.Gms.Maps;
using Android.Views;
using AndroidDevice;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.SignUp;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    /// <summary>
    /// The sign-up wizard: welcome, service, store, almost done, confirm with the terms, then the new customer logged in.
    /// </summary>
    [Collection(DeviceCollection.Name)]
    public class SignUpTests
    {
        private readonly DeviceFixture _f;

        public SignUpTests(DeviceFixture fixture)
        {
            _f = fixture;
        }

        private Device D => _f.Device;

        // The welcome page filled in; the service is picked by its caption, as a finger does.
        private void Welcome(string email, string phone, string service = null)
        {
            _f.Launch();
            D.Tap("activityWelcomeBtnCreateAccount");
            D.Type("tv_first_name", "Ann");
            D.Type("tv_last_name", "Lee");
            D.Type("tv_sign_up_phone_number", phone);
            D.Type("tv_email", email);
            D.Type("tv_password", "Abcdef12");
            D.Tap("signup_next");
            if (service != null)
            {
                D.Tap(service);
                D.Tap("signup_next");
            }
        }

        private void Address(string text)
        {
            D.Type("almostdone_address", text);
            D.Tap("almostdone_address", 0);
        }

        private void ConfirmWithTerms(bool onConfirmPage = false)
        {
            if (!onConfirmPage)
            {
                D.Tap("signup_next");
            }
            D.Tap("signup_next");
            D.Tap("checkBoxAcceptTerms");
            D.Tap("btnAccept");
        }

        [Fact]
        public void StoreCustomer_SignsUpWithATokenisedCardAndIsLoggedIn()
        {
            Welcome("store@signup.test", "2175550401", "tv_service");
            Assert.Equal(2, ((((ViewGroup)D.Find("map")).GetChildAt(0) as MapView).Map.Markers.Count));
            D.Tap("ListView", 1);
            Address("12 Oak");
            D.Type("almostdone_card_number", "4111111111111111");
            D.Type("almostdone_card_expiration", "1229");
            D.Type("almostdone_billing_zip", "62702");
            D.Tap("signup_next");
            Assert.Equal("12 Oak St\nSpringfield\nIL\n62702", _f.Text("tvSignUpConfirmPrimaryAddress").Replace("\r", ""));
            // back and on to the confirm page again: the terms link opens one dialog
            D.Back();
            D.Tap("signup_next");
            D.Tap("tvSignUpTermsOfuse");
            Assert.Single(_f.CloseDialogs());
            ConfirmWithTerms(onConfirmPage: true);

            Assert.Equal("Sign Up Complete", _f.Text("dialog_title"));
            D.Tap("dialog_active_button");
            Assert.IsType<HomeActivity>(D.Top);
            var customer = _f.Customer("store@signup.test");
            Assert.Equal("5a000000-0000-0000-0000-000000000002", (string)customer["AccountNodeID"]);
            Assert.Equal("Visa *1111", (string)customer["CreditCards"][0]["CardInfo"]);
            Assert.True((bool)customer["CreditCards"][0]["CardIsToken"]);
            Assert.Equal("62702", (string)customer["CreditCards"][0]["PostCode"]);
            Assert.Empty(D.Crashes);
        }

        [Fact]
        public void TheLoginScreensSignUpLink_OpensTheWizard()
        {
            _f.Launch();
            D.Tap("activityWelcomeBtnLogin");
            D.Tap("loginSignUpLinkButton");
            Assert.IsType<SignUpActivity>(D.Top);
        }

        [Fact]
        public void RouteCustomer_PicksAStopOfAMultiCustomerAddressAndKeepsTheRoute()
        {
            Welcome("route@signup.test", "2175550402", "tv_route");
            Address("200 Tower");
            D.Tap("almostdone_validate_route_address");
            D.Tap("select_dialog_listview", 1);
            D.Tap("btnOk");
            D.Tap("dialog_active_button");
            Assert.Contains("almostdone_card_camera ImageView", _f.Screen);
            D.Tap("almostdone_card_camera");
            D.Answer("card", "4111111111111111 11/28");
            ConfirmWithTerms();
            D.Tap("dialog_active_button");

            var customer = _f.Customer("route@signup.test");
            Assert.Equal("North Route", (string)customer["RouteName"]);
            Assert.Equal("200 Tower Ave", (string)customer["PrimaryAddress"]["Address1"]);
            Assert.Contains(_f.Server.Data["ServicePlanCustomers"].AsArray(), p => (string)p["CustomerID"] == (string)customer["CustomerID"]
                && (string)p["ServicePlanStopID"] == "57000000-0000-0000-0000-000000000002");
            Assert.IsType<HomeActivity>(D.Top);
        }

        [Fact]
        public void Fields_EmailInUse_InvalidCard_AndTheTokenServersRefusal()
        {
            _f.Launch();
            D.Tap("activityWelcomeBtnCreateAccount");
            Assert.Contains("tv_email EditText", _f.Screen);
            D.Tap("signup_next");
            Assert.Contains("First Name is required", D.Toasts.Last());
            Assert.Contains("Email is required", D.Toasts.Last());

            Welcome("jane@example.test", "2175550403");
            Assert.Contains("your email already", _f.Text("dialog_text"));
            D.Tap("dialog_negative_button");
            D.Type("tv_email", "locker@signup.test");
            D.Tap("signup_next");
            D.Tap("tv_locker");
            D.Tap("signup_next");
            Address("5 Elm");
            D.Type("almostdone_card_number", "4111111111111112");
            D.Type("almostdone_card_expiration", "1320");
            D.Tap("signup_next");
            Assert.Equal("Locker PIN is required\nCard Number is invalid\nCard Expiration is invalid", D.Toasts.Last().Replace("\r", ""));

            D.Type("almostdone_locker_pin", "1234");
            D.Type("almostdone_card_number", "18");
            D.Type("almostdone_card_expiration", "0130");
            ConfirmWithTerms();
            Assert.Equal("Unable to tokenize card.\n\nCard number is invalid.", _f.Text("dialog_text"));
            Assert.Null(_f.Customer("locker@signup.test"));
            Assert.Empty(D.Crashes);
        }
    }
}
