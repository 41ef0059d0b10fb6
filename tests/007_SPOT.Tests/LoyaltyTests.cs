using System.Linq;
using Android.Widget;
using SPOT.Mobile.Client.Android.UI.Coupon;
using SPOT.Mobile.Client.Android.UI.FreeCleaning;
using SPOT.Mobile.Client.Android.UI.GiftCards;
using SPOT.Mobile.Client.Android.UI.Help;
using SPOT.Mobile.Client.Android.UI.Kiosk;
using SPOT.Mobile.Client.Android.UI.Stores;
using Xunit;

namespace SPOT.Mobile.Client.Android.Tests
{
    // Stores, coupons, gift cards, refer a friend, kiosk and help, as Jane (steps in LockerTests.cs).
    [Collection(DeviceCollection.Name)]
    public class LoyaltyTests
    {
        private readonly DeviceFixture _fixture;

        public LoyaltyTests(DeviceFixture fixture)
        {
            _fixture = fixture;
        }

        private AndroidDevice.Device Device => _fixture.Device;

        private bool ShowsImage(string id, int occurrence = 0) => (Device.Find(id, occurrence) as ImageView)?.Bitmap != null;

        private string LastIntent => Device.OutgoingIntents.Last().Data?.ToString();

        [Fact]
        public void Stores_HoursCallAndDirections()
        {
            _fixture.OpenAsJane<HelpActivity>();
            Device.Tap("helpList", 0);

            Assert.IsType<StoresActivity>(Device.Top);
            Assert.Equal(new[] { "Main Street", "Lakeside" }, new[] { _fixture.Text("StoreName"), _fixture.Text("StoreName", 1) });
            Device.Tap("storeHoursButton", 1);
            Assert.Equal(("Monday", "8:00 AM"), (_fixture.Text("txtDay"), _fixture.Text("txtOpen")));
            Device.Back();
            Device.Tap("callNowButton", 1);
            Device.Tap("dialog_active_button");
            Assert.Equal("tel:2175550200", LastIntent);
            Device.Tap("directionsButton", 1);
            Device.Tap("dialog_active_button");
            Assert.StartsWith("geo:39.76,-89.68?q=9", LastIntent);
        }

        [Fact]
        public void Coupons_AvailableWithImagesHistoryAndFullScreen()
        {
            _fixture.OpenAsJane<CouponActivity>();

            Assert.Equal(new[] { "Free Shirt", "Ten Off" }, new[] { _fixture.Text("couponName"), _fixture.Text("couponName", 1) });
            Assert.True(ShowsImage("couponImage", 1));
            Device.Tap("couponImage", 1);
            Assert.IsType<FullScreenImageActivity>(Device.Top);
            Assert.True(ShowsImage("CouponDetailContents"));
            Device.Back();
            Device.Tap("tabRedeemedCoupons");
            Assert.Contains("Summer Deal", Names());

            // Opened again, from the cache.
            Device.Back();
            Device.Run(() => Device.Top.StartActivity(new global::Android.Content.Intent(Device.Top, typeof(CouponActivity))));
            Device.Settle();
            Assert.Equal(new[] { "Free Shirt", "Ten Off" }, Names().Take(2));
        }

        private string[] Names() => Enumerable.Range(0, 6).Select(i => _fixture.Text("couponName", i)).Where(n => n != null).ToArray();

        [Fact]
        public void Coupons_ARedeemedCouponMovesToTheRedeemedTab() => _fixture.Restoring(() =>
        {
            _fixture.OpenAsJane<CouponActivity>();
            Device.Tap("couponRedeem", 1);
            Assert.Equal("Coupon Redeemed", _fixture.Text("dialog_title"));
            Device.Tap("dialog_active_button");

            Assert.Equal(new[] { "Free Shirt" }, Names());
            Device.Tap("tabRedeemedCoupons");
            Assert.Equal("Ten Off", Names()[0]);
        });

        [Fact]
        public void Coupons_PromoCode_EmptyUnknownAndRedeemed() => _fixture.Restoring(() =>
        {
            _fixture.OpenAsJane<CouponActivity>();
            Device.Tap("couponCodeRedeem");
            Assert.Equal("Promo code is required", _fixture.Text("dialog_text"));
            Device.Tap("dialog_active_button");
            Device.Type("couponCode", "NOPE");
            Device.Tap("couponCodeRedeem");
            Assert.Equal("Award not found", _fixture.Text("dialog_text"));
            Device.Tap("dialog_active_button");
            Device.Type("couponCode", "SPRING5");
            Device.Tap("couponCodeRedeem");

            Assert.Equal("Promo Code Redeemed", _fixture.Text("dialog_title"));
            Assert.Contains(_fixture.Server.Data["Coupons"].AsArray(), c => (string)c["AwardID"] == "SPRING5");
            Device.Tap("dialog_active_button");
            Assert.Contains("Spring Five", Names());
        });

        [Fact]
        public void GiftCards_ListDetailWithBarcodeAndLink() => _fixture.Restoring(() =>
        {
            _fixture.OpenAsJane<GiftCardsActivity>();
            Assert.Equal("6001001500", _fixture.Text("tvCardNumberValue", 1));
            Device.Tap("lvGiftCards", 0);
            Assert.Equal(("6001001000", "25.00"), (_fixture.Text("tvCardNumberValue"), _fixture.Text("tvBalanceValue")));
            Assert.True(ShowsImage("imgBarcode"));
            Device.Back();

            Device.Tap("btnAdd");
            Device.Tap("btnOk");
            Assert.StartsWith("Gift Card Number is required", Device.Toasts.Last());
            Device.Type("etGiftCardsNumber", "123456");
            Device.Tap("btnOk");
            Assert.Equal("Gift card not found", _fixture.Text("dialog_text"));
            Device.Tap("dialog_active_button");
            Device.Tap("btnAdd");
            Device.Type("etGiftCardsNumber", "6001003000");
            Device.Tap("btnOk");
            Assert.Equal(("6001003000", "20.00"), (_fixture.Text("tvCardNumberValue", 2), _fixture.Text("tvBalanceValue", 2)));
        });

        [Fact]
        public void ReferAFriend_CodeThenInvites_FromContactsAndErrors() => _fixture.Restoring(() =>
        {
            Device.Contacts.Clear();
            Device.Contacts.Add(("Ann Archer", "ann@example.test", null));
            Device.Contacts.Add(("Carl Cole", "carl@example.test", null));
            _fixture.Set(LoginSteps.Settings.Views.Referral.CreditHidden, false);
            try
            {
                _fixture.OpenAsJane<FreeCleaningActivity>();
            }
            finally
            {
                _fixture.Set(LoginSteps.Settings.Views.Referral.CreditHidden, null);
            }
            Assert.Equal("JANE10", _fixture.Text("freecleaning_code"));
            Assert.Equal("5.00", _fixture.Text("sCashCredit"));
            Assert.Contains("$10.00", _fixture.Text("freecleaning_text_info"));
            Device.Tap("btn_invite");

            Assert.Equal("Email", ((UI.Widget.ViewBase.EditWithIcon)Device.Find("friend_email")).Hint);
            Device.Type("friend_email", "not-an-email");
            Device.Tap("btn_send_invite");
            Assert.Equal("Email is invalid", Device.Toasts.Last());
            Device.Type("friend_email", "john@example.test");
            Device.Tap("btn_send_invite");
            Assert.Equal("Email address is already in use", _fixture.Text("dialog_text"));
            Device.Tap("dialog_active_button");
            Device.Tap("btn_select_contacts");
            Device.Run(() => ((ArrayAdapter)((ListView)Device.Find("list")).Adapter).Filter.InvokeFilter("Carl"));
            Device.Settle();
            Device.Tap("list", 0);
            Device.Tap("btn_send_invite");

            Assert.Equal("Carl has been Notified!", _fixture.Text("dialog_title"));
            Assert.Contains(_fixture.Server.Data["Referrals"].AsArray(), r => (string)r["EmailAddress"] == "carl@example.test" && (string)r["ReferralCode"] == "JANE10");

            // offline the customer is not read, and Invite has no code to send
            Device.Crashes.Clear();
            _fixture.Offline(true);
            try
            {
                Device.Run(() => Device.Top.StartActivity(new global::Android.Content.Intent(Device.Top, typeof(FreeCleaningActivity))));
                Device.Settle();
                _fixture.CloseDialogs();
                Device.Tap("btn_invite");
            }
            finally
            {
                _fixture.Offline(false);
            }
            Assert.Empty(Device.Crashes);
        });

        [Fact]
        public void Kiosk_CustomerBarcodeAndReadyCount()
        {
            _fixture.OpenAsJane<KioskActivity>();

            Assert.True(ShowsImage("kiosk_barcode"));
            Assert.Equal("2 Orders, 3 Pieces, $18.00 Due", _fixture.Text("kiosk_available_counts"));
        }

        [Fact]
        public void Help_StoreContactsLinksAboutAndFeedback() => _fixture.Restoring(() =>
        {
            _fixture.OpenAsJane<HelpActivity>();
            foreach (var (row, target) in new[] { (1, "tel:217-555-0100"), (3, "https://mainstreet.store.test/faq"), (4, "https://mainstreet.store.test") })
            {
                Device.Tap("helpList", row);
                Assert.Equal(target, LastIntent);
            }
            Device.Tap("helpList", 2);
            Assert.Equal("message/rfc822", Device.OutgoingIntents.Last().Type);
            Device.Tap("helpList", 6);
            Assert.Equal(("My Dry Cleaner 1.0.0.0", "Customer Key: C1001"), (_fixture.Text("versionValue"), _fixture.Text("customerKeyValue")));
            Device.Back();

            Device.Tap("helpList", 5);
            Device.Tap("rbFeedbackRating", 4);
            Device.Type("etFeedbackComments", "Great service");
            Device.Tap("btnSendFeedback");
            var feedback = _fixture.Server.Data["Feedback"].AsArray().Last();
            Assert.Equal((4, "Great service"), ((int)feedback["Rating"], (string)feedback["Comments"]));

            // with no stores listed there is no store information to open
            _fixture.Server.Data["Stores"] = new System.Text.Json.Nodes.JsonArray();
            _fixture.Launch();
            _fixture.OpenAsJane<HelpActivity>();
            Device.Tap("helpList", 0);
            Assert.IsNotType<StoresActivity>(Device.Top);
        });
    }
}
