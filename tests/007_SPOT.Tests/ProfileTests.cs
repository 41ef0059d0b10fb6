using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.Json.Nodes;
using AndroidDevice;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    /// <summary>
    /// The profile (edit and save, notification groups, special instructions, convert to delivery) and the credit
    /// cards (add by the camera or typed, tokenised; reorder; remove).
    /// </summary>
    [Collection(DeviceCollection.Name)]
    public class ProfileTests
    {
        private readonly DeviceFixture _f;

        public ProfileTests(DeviceFixture fixture)
        {
            _f = fixture;
        }

        private Device D => _f.Device;

        // A customer of the test's own, copied from a seeded one (whose record other tests rely on), logged in and on the
        // profile screen in edit mode.
        private JsonObject EditProfile(string from, string email, string phone)
        {
            var customer = (JsonObject)_f.Server.Data["Customers"].AsArray().First(c => (string)c["EmailAddress"] == from).DeepClone();
            customer["CustomerID"] = Guid.NewGuid().ToString();
            customer["EmailAddress"] = email;
            customer["AuthTokens"] = new JsonObject();
            customer["Phones"] = new JsonArray(new JsonObject { ["Number"] = phone, ["PhoneType"] = "Mobile" });
            _f.Server.Data["Customers"].AsArray().Add(customer);
            D.Reset();
            D.Run(() => _f.App.SPOTAPIManager.ClearCache());
            D.Run(() => _f.App.Services.Customer.Login(email, (string)customer["Password"])).GetAwaiter().GetResult();
            D.Launch();
            while (D.TopDialog != null)
            {
                D.Back();
            }
            D.Tap("lvMenu", 0);
            D.Tap("header_app_right");
            return customer;
        }

        private string Field(string id) => (D.Find(id) as EditWithIcon)?.Text;

        [Fact]
        public void Profile_EditedNamesEmailAndInstructionsAreSaved()
        {
            var customer = EditProfile("jane@example.test", "pat@profile.test", "2175550501");
            Assert.Equal("Springfield", Field("fragment_profile_edit_city"));
            Assert.Equal("IL", Field("fragment_profile_edit_state"));
            D.Type("fragment_profile_edit_firstname", "Pat");
            D.Type("fragment_profile_edit_email", "pat2@profile.test");
            D.Tap("fragment_profile_button_instruction");
            D.Type("et_cleaning_instructions", "Light starch");
            D.Tap("bSave");
            D.Tap("header_app_right");

            Assert.Equal("Edit", _f.Text("header_app_right"));
            Assert.Equal("Pat", (string)customer["FirstName"]);
            Assert.Equal("pat2@profile.test", (string)customer["EmailAddress"]);
            Assert.Equal("Light starch", (string)customer["CleaningInstructions"]);
            Assert.Single(customer["Notifications"].AsArray());
            Assert.Empty(D.Crashes);
        }

        [Fact]
        public void Profile_APreferenceTheCustomerHadNoValueFor()
        {
            var customer = EditProfile("john@example.test", "pref@profile.test", "2175550506");
            D.Tap("fragment_profile_listview_preferences", 7);
            D.Tap("list", 1);
            D.Tap("header_app_right");

            Assert.Equal("Light", (string)customer["Preferences"].AsArray().Single(p => (string)p["Name"] == "Starch")["Value"]);
        }

        [Fact]
        public void NotificationGroups_AMethodTurnedOnJoinsTheOnesTheCustomerHad_AndOffAgainLeavesThem()
        {
            var customer = EditProfile("jane@example.test", "nat@profile.test", "2175550502");
            List<string> Methods() => customer["Notifications"].AsArray().Where(n => (string)n["NotificationTypeName"] == "OrderReady")
                .Select(n => (string)n["NotificationMethodName"]).OrderBy(m => m).ToList();
            D.Tap("fragment_profile_button_notification");
            D.Tap("notificationGroupsListView", 3);
            D.Tap("header_app_right");
            Assert.Equal(new[] { "Email1", "PhoneSMS" }, Methods());

            // Reopened, the screen shows what was saved.
            D.Tap("fragment_profile_button_notification");
            D.Tap("notificationGroupsListView", 3);
            D.Tap("header_app_right");
            Assert.Equal(new[] { "Email1" }, Methods());
        }

        [Fact]
        public void ConvertToDelivery_WithANewDefaultCardAndADeliveryAddress()
        {
            var customer = EditProfile("john@example.test", "del@profile.test", "2175550503");
            D.Tap("fragment_profile_button_delivery_enable");
            D.Tap("dialog_active_button");
            D.Tap("dialog_active_button");
            D.Type("etCreditCardNumber", "5555555555554444");
            D.Type("etCreditCardExpiration", "0831");
            D.Tap("btnAdd");
            D.Tap("right");
            D.Tap("creditCards", 1);
            D.Tap("supplementalActionButton");
            D.Back();
            D.Type("et_profile_address", "5 Elm");
            D.Settle();
            D.Tap("et_profile_address", 0);
            D.Tap("btn_save_address");
            D.Tap("dialog_active_button");
            D.Tap("header_app_right");

            Assert.Equal("South Route", (string)customer["RouteName"]);
            Assert.Equal("5 Elm St", (string)customer["DeliveryAddress"]["Address1"]);
            Assert.Contains(customer["CreditCards"].AsArray(), c => (string)c["CardInfo"] == "MasterCard *4444" && (bool)c["CardIsToken"] && (bool)c["SetPrimary"]);
        }

        [Fact]
        public void CreditCards_ReadByTheCameraReorderedAndRemoved()
        {
            var customer = EditProfile("jane@example.test", "card@profile.test", "2175550504");
            D.Tap("fragment_profile_button_edit_credit_card");
            D.Tap("ivCreditCardNumber");
            D.Answer("card", "378282246310005 10/30");
            D.Type("etCreditCardBillingZip", "62701");
            D.Tap("btnAdd");
            D.Drag("lvCreditCards", 3, 1);
            D.Tap("removeSearchEntry", 1);
            D.Tap("dialog_active_button");
            D.Back();
            D.Tap("header_app_right");

            var cards = customer["CreditCards"].AsArray().Select(c => (string)c["CardInfo"] + ((bool)c["SetPrimary"] ? " (default)" : "")).ToList();
            Assert.Equal(new[] { "Discover *1117 (default)", "American Express *0005" }, cards);
            Assert.Equal("62701", (string)customer["CreditCards"][1]["PostCode"]);
        }

        [Fact]
        public void Fields_EmailInUse_InvalidCard_AndTheTokenServersRefusal()
        {
            var customer = EditProfile("jane@example.test", "err@profile.test", "2175550505");
            D.Type("fragment_profile_edit_firstname", "");
            D.Tap("header_app_right");
            Assert.Contains("First Name is required", D.Toasts.Last());

            D.Type("fragment_profile_edit_firstname", "Erin");
            D.Type("fragment_profile_edit_email", "john@example.test");
            D.Tap("header_app_right");
            Assert.Equal("Email address is already in use", _f.Text("dialog_text"));
            D.Back();

            D.Type("fragment_profile_edit_email", "err@profile.test");
            D.Tap("fragment_profile_button_edit_credit_card");
            D.Type("etCreditCardNumber", "4111111111111112");
            D.Type("etCreditCardExpiration", "1320");
            D.Tap("btnAdd");
            Assert.Equal("Card Number is invalid\nCard Expiration is invalid", D.Toasts.Last().Replace("\r", ""));
            D.Type("etCreditCardNumber", "18");
            D.Type("etCreditCardExpiration", "0130");
            D.Tap("btnAdd");
            D.Back();
            D.Tap("header_app_right");
            Assert.Equal("Unable to tokenize card.\n\nCard number is invalid.", _f.Text("dialog_text"));
            Assert.Equal("Jane", (string)customer["FirstName"]);
            Assert.Empty(D.Crashes);
        }
    }
}
