using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.Clearent;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using SPOT.Mobile.Client.Core.UI.Order;
using SPOT.Mobile.Client.Core.UI.Password.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using Xunit;

namespace SPOT.Mobile.Client.Core.Tests
{
    /// <summary>
    /// The customer jobs through 008's services, as VELRENIAApp joins them, against the server stand-in (stubs/SPOTServer and its data.json).
    /// </summary>
    [Collection(AppCollection.Name)]
    public class ServerJobsTests
    {
        private const string Jane = "jane@example.test";
        private const string JanePassword = "Secret123";
        private static readonly Guid JaneID = new Guid("c0000000-0000-0000-0000-000000000001");
        private static readonly Guid MainStore = new Guid("5a000000-0000-0000-0000-000000000001");
        private static readonly Guid Lakeside = new Guid("5a000000-0000-0000-0000-000000000002");
        private static readonly Guid NorthRoute = new Guid("70000000-0000-0000-0000-000000000001");

        private readonly AppFixture _f;
        private readonly SPOTServer.Server _server;
        private readonly CustomerService _customers;

        public ServerJobsTests(AppFixture fixture)
        {
            _f = fixture;
            _server = fixture.Server;
            _customers = fixture.App.Services.Customer;
            // each job starts as a fresh start of the app does: with no session stored
            _f.DB.SessionStorage.ClearAllCachedData();
        }

        /// <summary>Runs a call whose handler may fire twice (cached, then actual) and returns the last result.</summary>
        private static async Task<T> Last<T>(Func<Action<T>, Task> call)
        {
            var results = new List<T>();
            await call(results.Add);
            return results.Last();
        }

        private Task LoginJane() => _customers.Login(Jane, JanePassword);

        [Fact]
        public async Task Login_by_sms_code()
        {
            GenerateMobileLoginCodeReturnObject sent = null;
            await _customers.GenerateMobileLoginCode(new GenerateMobileLoginCodeParams { PhoneNumber = "(217) 555-0111" }, r => sent = r);
            Assert.True(sent.Success);
            var code = _server.Outbox.Last().Split(' ').Last();

            var args = new ValidateMobileLoginCodeParams { PhoneNumber = "2175550111", MobileLoginCode = "000000", GenerateAuthorizationToken = true };
            var wrong = await Last<ValidateMobileLoginCodeReturnObject>(h => _customers.ValidateMobileLoginCode(args, h));
            Assert.False(wrong.Success);

            args.MobileLoginCode = code;
            var valid = await Last<ValidateMobileLoginCodeReturnObject>(h => _customers.ValidateMobileLoginCode(args, h));
            Assert.True(valid.Success);
            Assert.Equal(JaneID, valid.CustomerInfo.CustomerID);

            var session = await _customers.LoginViaExternalAuth("SPOT", valid.AuthorizationToken);
            Assert.Equal(JaneID.ToString(), session.CustomerID);
        }

        [Fact]
        public async Task Mobile_code_reset_gives_email_and_password_and_ends_the_call_for_a_change()
        {
            var lee = _server.Data["Customers"].AsArray().Single(c => (string)c["CustomerKey"] == "C1004");
            lee["ChangePassword"] = true;
            await _customers.GenerateMobileLoginCode(new GenerateMobileLoginCodeParams { PhoneNumber = "217-555-0333" }, r => { });
            var args = new ResetWithMobileLoginCodeParams { PhoneNumber = "2175550333", MobileLoginCode = _server.Outbox.Last().Split(' ').Last(), EmailAddress = Jane, Password = "LeeFox12" };
            ResetWithMobileLoginCodeReturnObject reset = null;
            await _customers.ResetWithMobileLoginCode(args, r => reset = r);
            Assert.Equal((false, "Email address is already in use"), (reset.Success, reset.Message));

            args.EmailAddress = "lee@example.test";
            await _customers.ResetWithMobileLoginCode(args, r => reset = r);
            Assert.Equal("Fox, Lee", reset.CustomerInfo.Name);
            Assert.False((await _customers.Login("lee@example.test", "LeeFox12")).ChangePassword);
        }

        [Fact]
        public async Task Password_change_prompt_reminder_and_change()
        {
            const string kim = "kim@example.test";
            var session = await _customers.Login(kim, "Temp0000");
            Assert.True(session.ChangePassword);
            Assert.StartsWith("This password is not secure", session.PasswordComment);

            await _customers.RememberPasswordRequest(new RememberPasswordModel { EmailAddress = kim, ResetFinishURL = "https://reset.test/finish" });
            var key = _server.Outbox.Last().Split('/').Last();

            Assert.True(await _customers.ChangePasswordRequest(new ChangePasswordModel { Guid = key, Password = "NewPass99" }));
            Assert.False((await _customers.Login(kim, "NewPass99")).ChangePassword);
        }

        [Fact]
        public async Task Sign_up()
        {
            const string email = "nia@example.test";
            var attempt = await Last<SaveSignUpAttemptReturnObject>(h => _customers.SaveSignUpAttempt(new SaveSignUpAttemptArgs { EmailAddress = email, SignupType = "M" }, h));
            Assert.NotEqual(Guid.Empty, attempt.SignupAttemptID);
            await _customers.CheckEmail(email);

            var model = new SignUpModel();
            model.UserInfo.FirstName = "Nia";
            model.UserInfo.LastName = "New";
            model.UserInfo.Email = email;
            model.UserInfo.Password = "Start123";
            model.UserInfo.Phones.Add(new PhoneModel { Number = "217-555-0444", PhoneType = "Mobile" });
            model.UserInfo.PromoCode = "WELCOME";
            model.UserInfo.ReferralCode = "JANE10";
            model.ServiceSelector.CleaningServiceType = CleaningServiceType.PickupAndDelivery;
            model.RouteStoreID = Lakeside;
            model.RouteID = NorthRoute;
            model.BillingInfo.PrimaryAddress = new AddressModel { Address1 = "9 Lake Rd", City = "Springfield", State = "IL", Zip = "62704" };
            model.BillingInfo.CardNumber = "4111111111111111";
            model.BillingInfo.CardExpiration = "12/30";
            await _customers.SignUp(model);

            await Assert.ThrowsAsync<SPOTAPIException>(() => _customers.CheckEmail(email));
            await _customers.Login(email, "Start123");
            var customer = await Last<GetCustomerReturnObject>(h => _customers.GetCustomer(h, CachePolicy.OnlyActualData));
            Assert.Equal("New, Nia", customer.Name);
            Assert.Equal(Lakeside, customer.AccountNodeID);
            Assert.Equal("North Route", customer.RouteName);
            Assert.Equal("Visa *1111", customer.CreditCards.Single().CardInfo);
            Assert.Contains(_server.Data["Coupons"].AsArray(), c => (string)c["CustomerID"] == customer.CustomerID.ToString() && (string)c["AwardID"] == "WELCOME");
            Assert.Contains(_server.Data["Referrals"].AsArray(), r => (string)r["EmailAddress"] == email && (string)r["CustomerID"] == JaneID.ToString());
        }

        [Fact]
        public async Task Profile_read_and_save_notifications_and_preferences()
        {
            await LoginJane();
            ProfileModel profile = null;
            List<PreferenceModel> preferences = null;
            await _customers.GetProfile((p, list) => { profile = p; preferences = list; }, CachePolicy.OnlyActualData);

            Assert.Equal("Doe", profile.LastName);
            Assert.Equal("Main Street", profile.StoreName);
            Assert.Contains(profile.Phones, p => p.PhoneType == "Business");
            Assert.Equal(new[] { "None", "Light" }, preferences.Single(p => p.Name == "Starch").Values);

            profile.CleaningInstructions = "Hang everything";
            profile.Preferences.Single(p => p.Name == "Starch").Value = "None";
            await _customers.SaveProfile(profile);
            var saved = await Last<GetCustomerReturnObject>(h => _customers.GetCustomer(h, CachePolicy.OnlyActualData));
            Assert.Equal("Hang everything", saved.CleaningInstructions);
            Assert.Equal("None", saved.Preferences.Single(p => p.Name == "Starch").Value);
            Assert.Equal(NorthRoute, saved.RouteID);

            var notifications = await Last<GetNotificationsListReturnObject>(h => _customers.GetNotifications(h, CachePolicy.OnlyActualData));
            Assert.Equal(3, notifications.Count);
            var byType = await Last<GetNotificationsV2ReturnObject>(h => _customers.GetNotificationsV2(h, CachePolicy.OnlyActualData));
            Assert.Equal(new[] { "Email1", "PhoneSMS" }, byType.NotificationTypes.Single(t => t.Name == "OrderReady").AllowedMethods);
        }

        [Fact]
        public async Task Credit_cards_with_tokenisation()
        {
            await LoginJane();
            var settings = await Last<GetCreditCardSettingsReturnObject>(h => _customers.GetCreditCardSettings(h));
            var creditCards = _f.App.Services.CreditCard;
            var token = await Last<CreditCardToken>(h => creditCards.GetToken(settings.ProcessorName,
                new CreditCardTokenArgs { CardNumber = "5555555555554444", CardCSC = "123", ExpiryMonth = 1, ExpiryYear = DateTime.Today.Year + 2 }, h));
            Assert.Equal("MasterCard", token.CardType);
            Assert.Equal("4444", token.Last4Digits);

            var refused = await Assert.ThrowsAsync<ClearentAPIException>(() => creditCards.GetToken(settings.ProcessorName,
                new CreditCardTokenArgs { CardNumber = "5555555555554445", ExpiryMonth = 1, ExpiryYear = DateTime.Today.Year + 2 }, t => { }));
            Assert.Equal("Card number is invalid.", refused.Message);

            var cards = await Last<List<CreditCardModel>>(h => _customers.GetCreditCards(h));
            cards.ForEach(c => c.SetPrimary = false);
            cards.Add(new CreditCardModel { IsNewCard = true, CardNumber = "MasterCard *4444", CardToken = token.TokenId, CardExpiration = "01/30", SetPrimary = true });
            await _customers.SaveCreditCards(cards);

            var saved = await Last<List<CreditCardModel>>(h => _customers.GetCreditCards(h));
            Assert.Equal("MasterCard *4444", saved.Single(c => c.SetPrimary).CardNumber);
            Assert.Equal(cards.Count, saved.Count);

            saved.Reverse();
            for (int i = 0; i < saved.Count; i++) saved[i].CardOrdinal = i + 1;
            await _customers.SaveCreditCards(saved);
            Assert.Equal(saved.Select(c => c.CardNumber), (await Last<List<CreditCardModel>>(h => _customers.GetCreditCards(h))).Select(c => c.CardNumber));

            // a card added after a removal is numbered past the highest
            saved[0].MarkDeleted = true;
            saved.Add(new CreditCardModel { IsNewCard = true, CardNumber = "MasterCard *4444", CardToken = token.TokenId, CardExpiration = "01/30" });
            await _customers.SaveCreditCards(saved);
            var ordinals = (await Last<List<CreditCardModel>>(h => _customers.GetCreditCards(h))).Select(c => c.CardOrdinal).ToList();
            Assert.Equal(ordinals.Distinct(), ordinals);
        }

        [Fact]
        public async Task Orders_by_state_and_order_detail()
        {
            await LoginJane();
            var orders = _f.App.Services.Order;
            Func<InvoiceFilterType, Task<List<OrderItem>>> byState = async filter =>
                (await Last<List<OrderByStore>>(h => orders.GetOrderByStoresAsync(filter, h))).SelectMany(s => s.OrderItems).ToList();

            var inProcess = await byState(InvoiceFilterType.Processing);
            Assert.Equal(new[] { "100201", "100204" }, inProcess.Select(o => o.InvoiceKey).OrderBy(k => k));
            var sold = await byState(InvoiceFilterType.SoldClosed);
            Assert.Equal(new[] { "100100", "100150" }, sold.Select(o => o.InvoiceKey).OrderBy(k => k));
            var ready = await Last<List<OrderByStore>>(h => orders.GetOrderByStoresAsync(InvoiceFilterType.ReadyDelivery, h));
            Assert.Equal(new[] { "Main Street", "Lakeside" }, ready.Select(s => s.Name));
            Assert.Equal(2, ready.SelectMany(s => s.OrderItems).Count(o => o.OnStorageConveyor));

            var detail = await Last<GetInvoiceDetailsReturnObject>(h => orders.GetOrderDetails(inProcess.Single(o => o.InvoiceKey == "100201").InvoiceID, h));
            Assert.Equal(3, detail.PieceCount);
            Assert.Equal(new[] { "Shirt", "Jacket" }, detail.Items.Select(i => i.Description));
            Assert.Equal(("Shirts", 2, "Replaced a missing button"), (detail.Items[0].CategoryName, detail.Items[0].Quantity, detail.Items[0].Comments.Single().Comment));
            Assert.Empty(detail.Items[1].Details);
            Assert.Empty(detail.Payments);
            // 8.00 less the 1.85 coupon, plus 0.50 and 0.60 of taxes
            var closed = await Last<GetInvoiceDetailsReturnObject>(h => orders.GetOrderDetails(sold.Single(o => o.InvoiceKey == "100150").InvoiceID, h));
            Assert.Equal(("8.00", "0.50", "0.60", "7.25"), (closed.SubTotal, closed.EnviroTax, closed.TaxTotal, closed.Total));
            Assert.Equal("Shirt Special", closed.Coupons.Single().Name);
            Assert.Equal("7.25", closed.Payments.Single().AppliedAmount);
        }

        [Fact]
        public async Task Invoice_cache_by_filter_and_ready_orders_by_service_type()
        {
            await LoginJane();
            var orders = _f.App.Services.Order;
            Func<CachePolicy, Task<GetInvoiceListReturnObject>> inProcess = policy => Last<GetInvoiceListReturnObject>(h => orders.GetInProcessOrders(h, policy));
            Func<Task> soldClosed = () => orders.GetOrderByStoresAsync(InvoiceFilterType.SoldClosed, l => { });

            // a filter not read yet comes from the server; a read replaces the entries of its own filter only
            await soldClosed();
            Assert.Equal(2, (await inProcess(CachePolicy.CachedOrActualData)).Count);
            await inProcess(CachePolicy.OnlyActualData);
            await soldClosed();
            Assert.Equal(new[] { "100201", "100204" }, (await inProcess(CachePolicy.OnlyCachedData)).Select(i => i.InvoiceKey));

            var lockers = await Last<ReadyOrdersSummaryInfo>(h => orders.GetSummaryInfoForReadyOrdersByStore(Lakeside, InvoiceServiceType.Locker, h, CachePolicy.OnlyActualData));
            Assert.Equal(3, lockers.TotalPieceCount);
            Assert.Equal(new[] { Lakeside, MainStore }, await Last<List<Guid>>(h => orders.GetReadyOrdersStoreIds(InvoiceServiceType.Locker, h)));
        }

        [Fact]
        public async Task Ready_orders_summary_schedule_delivery_pay_and_convert_to_delivery()
        {
            await LoginJane();
            var orders = _f.App.Services.Order;
            var summary = await Last<GetReadyOrdersSummaryResponse>(h => orders.GetReadyOrdersSummary(h, CachePolicy.OnlyActualData));
            Assert.Equal(new[] { "100202", "100206" }, summary.Invoices.Invoices.Select(i => i.InvoiceKey));
            var ready = summary.Invoices.Invoices[0];
            Assert.True(summary.Delivery.CanScheduleDelivery);
            Assert.Equal("Station Lockers", summary.Lockers.Summary.Single().LockerBankKey);

            var check = await Last<CheckScheduleDeliveryReturnObject>(h => orders.CheckScheduleDelivery(new CheckScheduleDeliveryParams { ReturnOrders = true }, h));
            Assert.Contains(check.Invoices, i => i.InvoiceID == ready.InvoiceID);

            var status = await Last<CustomerPaymentStatus>(h => _customers.CheckPaymentStatus(new CheckPaymentStatusParams { Amount = 18m }, h));
            Assert.True(status.AmountWillClear);
            Assert.Equal(13m, status.PaymentTypes.Single(t => t.PaymentType == "Credit Card").AvailableAmount);
            var paid = await Last<List<CustomerPaymentData>>(h => _customers.PayCustomerOrders(
                new PayCustomerOrdersParams { StoreID = ready.SPAccountNodeID, OrderIDList = ready.InvoiceID.ToString(), Amount = 18m, Context = "Delivery", Origin = "M" }, h));
            Assert.Equal(new[] { ("Cash Credit", 5m), ("Credit Card", 13m) }, paid.Select(p => (p.PaymentType, p.Amount)));
            var unpaidLocker = summary.Lockers.Orders.Single(o => o.CustomerLockerPINType == "R" && o.InvoiceBalance > 0);
            paid = await Last<List<CustomerPaymentData>>(h => _customers.PayCustomerOrders(
                new PayCustomerOrdersParams { OrderIDList = unpaidLocker.InvoiceID.ToString(), Amount = unpaidLocker.InvoiceBalance, Context = "Delivery", Origin = "M" }, h));
            Assert.Equal(("Credit Card", 14m), (paid.Single().PaymentType, paid.Single().Amount));
            Assert.All((await Last<LockerOrders>(h => _f.App.Services.Locker.GetLockerOrders(h))).Orders, o => Assert.Equal(0m, o.InvoiceBalance));

            await _customers.ConvertToDelivery(new ConvertToDeliveryArgs { RouteID = NorthRoute, PickupType = 1, DeliveryType = 1 });
            summary = await Last<GetReadyOrdersSummaryResponse>(h => orders.GetReadyOrdersSummary(h, CachePolicy.OnlyActualData));
            Assert.Empty(summary.Invoices.Invoices);
            var detail = await Last<GetInvoiceDetailsReturnObject>(h => orders.GetOrderDetails(ready.InvoiceID, h));
            Assert.Equal("D", detail.ServiceType);
            Assert.Equal("0.00", detail.Balance);
            Assert.Equal(new[] { "Cash Credit", "Credit Card" }, detail.Payments.Select(p => p.TenderTypeToken));
        }

        [Fact]
        public async Task Locker_banks_and_drop_off()
        {
            _f.App.SPOTAPIManager.ClearCache();
            await LoginJane();
            var lockers = _f.App.Services.Locker;
            // nothing cached yet: the server's banks
            var nearby = await Last<List<LockerBankEntry>>(h => lockers.GetLockerBanks(new GetLockerBanksParams
                { RequestType = "Nearby", Latitude = 39.80, Longitude = -89.64, MaximumDistance = 2000, IncludeLockers = true }, h, CachePolicy.CachedOrActualData));
            var bank = nearby.Single();
            var free = bank.Lockers.First(u => !u.Occupied);

            var dropOff = new PostLockerEventParams { LockerID = free.ID, EventType = "D", Comments = "Two shirts" };
            await lockers.PostLockerEvent(dropOff);
            var orders = await Last<LockerOrders>(h => lockers.GetLockerOrders(h));
            Assert.Contains(orders.Orders, o => o.LockerKey == free.LocalNodeKey && o.CustomerID == JaneID);
            var after = await Last<GetLockerBankReturnObject>(h => lockers.GetLockerBank(new GetLockerBankParams { LockerID = bank.ID }, h));
            Assert.True(after.Lockers.Single(u => u.ID == free.ID).Occupied);
        }

        [Fact]
        public async Task Coupons_redeemed_coupons_and_coupon_image()
        {
            await LoginJane();
            var coupons = _f.App.Services.Coupon;
            // cache first, as the screens read them; the login has emptied the cache
            var current = await Last<GetCouponsListReturnObject>(h => coupons.GetCoupons(new GetCouponsArgs(), h, CachePolicy.CachedOrActualData));
            Assert.Contains(current, c => c.Name == "Ten Off");
            Assert.DoesNotContain(current, c => c.Name == "Old Offer" || c.Name == "Shirt Special");
            var history = await Last<GetCouponsListReturnObject>(h => coupons.GetCoupons(new GetCouponsArgs { IncludeHistory = true }, h, CachePolicy.CachedOrActualData));
            Assert.Contains(history, c => c.Name == "Old Offer");
            Assert.Equal(current.Count, (await Last<GetCouponsListReturnObject>(h => coupons.GetCoupons(new GetCouponsArgs(), h, CachePolicy.OnlyCachedData))).Count);
            var redeemed = await Last<GetRedeemedCouponsListReturnObject>(h => coupons.GetRedeemedCoupons(h, CachePolicy.CachedOrActualData));
            Assert.Equal(new[] { "Shirt Special", "Summer Deal" }, redeemed.Select(c => c.Name));

            var id = current.Single(c => c.Name == "Ten Off").ID;
            var image = await Last<GetCouponImageReturnObject>(h => coupons.GetCouponImage(new GetCouponImageArgs { CouponInstanceID = id }, h, CachePolicy.CachedOrActualData));
            Assert.StartsWith("iVBORw0KGgo", image.ImageBase64);
        }

        [Fact]
        public async Task Gift_cards_list_and_add()
        {
            await LoginJane();
            Assert.Equal(new[] { "6001001000", "6001001500" }, (await Last<List<GiftCardModel>>(h => _customers.GetGiftCards(h))).Select(g => g.AccountInfo));

            var added = await _customers.AddGiftCards(new AddGiftCardModel { Number = "6001002000" });
            Assert.Equal("50.00", added.Balance);
            Assert.Equal(3, (await Last<List<GiftCardModel>>(h => _customers.GetGiftCards(h))).Count);
        }

        [Fact]
        public async Task Referral()
        {
            await LoginJane();
            const string friend = "fay@example.test";
            await _customers.CheckEmail(friend);
            await _customers.CheckReferral(friend);

            await _customers.CreateReferralRequest(new CreateReferralRequestArgs { ReferralCode = "JANE10", EmailAddress = friend, FirstName = "Fay", LastName = "Friend", SendEmail = true });
            Assert.Contains(_server.Outbox, m => m.StartsWith("To " + friend) && m.Contains("JANE10"));
            await Assert.ThrowsAsync<SPOTAPIException>(() => _customers.CheckReferral(friend));
        }

        [Fact]
        public async Task On_my_way()
        {
            await LoginJane();
            await _customers.NotifyPickup(MainStore, 15);

            var notice = _server.Data["PickupNotices"].AsArray().Last();
            Assert.Equal(JaneID.ToString(), notice["CustomerID"].ToString());
            Assert.Equal(MainStore.ToString(), notice["StoreID"].ToString());
            Assert.NotNull(notice["ExpectedDateTime"]);
        }

        [Fact]
        public async Task States_settings_and_locality_settings()
        {
            var states = await Last<List<StateModel>>(h => _customers.GetStates(h, CachePolicy.OnlyActualData));
            Assert.Contains(states, s => s.Key == "IL" && s.Name == "Illinois");

            _f.App.SPOTAPIManager.ClearCache();
            var settings = await Last<GetSettingsReturnObject>(h => _customers.GetSettings(h, CachePolicy.CachedOrActualData));
            Assert.Equal("Springfield Cleaners", settings.CustomerConnectSettings.General.BrandName);
            Assert.Equal("Free Cleaning", settings.CustomerConnectSettings.General.CustomerReferral.ReferralCoupon);
            Assert.Equal("1", settings.CustomerConnectSettings.CreditCards.EnableTokens);

            var locality = await Last<LocalitySettingsReturnObject>(h => _f.App.Services.Locality.GetLocalitySettings(h));
            Assert.Equal("USA", locality.LocalityNameShort);
            Assert.Equal("$", locality.CurrencySymbol);
        }

        [Fact]
        public async Task Stores()
        {
            var stores = await Last<GetStoreListReturnObject>(h => _customers.GetStores(h));
            Assert.Equal(new[] { "Main Street", "Lakeside" }, stores.Select(s => s.StoreName));
            Assert.Contains(stores[0].HoursOfOperationList, h => h.Day == "Sunday" && !h.IsOpen);
            Assert.Equal("62701", stores[0].PhysicalAddress.Zip);
        }

        [Fact]
        public async Task Route_info_and_multi_customer_stops()
        {
            await LoginJane();
            var route = await _customers.GetRouteInfo(new Address { Address1 = "12 Oak St", City = "Springfield", State = "IL", Zip = "62702" });
            Assert.Equal(NorthRoute, route.RouteID);
            Assert.Equal("Main Street", route.DropStoreName);
            Assert.Null(await _customers.GetRouteID(new GeoLocation { Latitude = 39.76, Longitude = -89.68 }));

            var stops = await Last<List<MultiCustomerStop>>(h => _customers.RetrieveMultiCustomerStopsByAddress(
                new AddressModel { Address1 = "200 Tower Ave", City = "Springfield", State = "IL", Zip = "62702" }, h));
            Assert.Equal(new[] { "Tower Lobby", "Tower Mailroom" }, stops.Select(s => s.ToString()));
            var stop = stops[0];
            var id = await _customers.SaveServicePlanCustomer(new ServicePlanStopMultiCustomer { ServicePlanStopID = stop.RouteStopID, CustomerAddress2 = "Suite 9" });
            var onStop = await Last<List<ServicePlanStopMultiCustomer>>(h => _customers.RetrieveServicePlanCustomers(
                new ServicePlanCustomerIDParams { ServicePlanStopID = stop.RouteStopID.ToString() }, h));
            Assert.Contains(onStop, c => c.ID == id && c.CustomerID == JaneID && c.CustomerAddress2 == "Suite 9");
            Assert.Equal(2, onStop.Count);
        }

        [Fact]
        public async Task Route_visits_pickup_request_and_cancel()
        {
            await LoginJane();
            Func<Task<GetProspectiveRouteVisitsReturnObject>> visits = () => Last<GetProspectiveRouteVisitsReturnObject>(h => _customers.GetProspectiveRouteVisits(h));
            var offered = await visits();
            var pickup = offered.PickupVisits[offered.GetDefaultPickupVisit()];
            var delivery = offered.DeliveryVisits[offered.GetDefaultDeliveryVisit(pickup.Ordinal)];
            Assert.Equal((2, 2), (offered.PickupVisits.Count, offered.DeliveryVisits.Count));

            var request = await _f.App.SPOTAPIClient.SaveRouteVisitRequest(new SaveRouteVisitRequestArgs
                { PickupDate = pickup.ETAStart, DeliveryDate = delivery.ETAStart, PickupRouteID = pickup.RouteID, InstructionsRequests = "Ring twice" });
            var scheduled = await visits();
            Assert.Equal(request.PickupID.ToString(), scheduled.PickupVisits[pickup.Ordinal].ScheduledVisitID);
            Assert.True(scheduled.DeliveryVisits[delivery.Ordinal].CustomerIsScheduled);

            await _f.App.SPOTAPIClient.SaveRouteVisitDelete(request.PickupID.ToString(), pickup.ETAStart, "");
            Assert.DoesNotContain((await visits()).PickupVisits, v => v.CustomerIsScheduled);
        }

        [Fact]
        public async Task Push_token()
        {
            await LoginJane();
            var application = Guid.NewGuid();
            await _customers.SetPushToken("push-token-1", application);

            var saved = _server.Data["PushTokens"].AsArray().Single(p => p["ApplicationID"].ToString() == application.ToString());
            Assert.Equal("push-token-1", saved["PushToken"].ToString());
            Assert.Equal("Android", saved["Platform"].ToString());
            Assert.Equal("push-token-1", _f.DB.SessionStorage.GetSessionOrNull().PushToken);
        }

        [Fact]
        public async Task Widget_metadata()
        {
            var client = new SPOTAPIClient(_f.App.UserAgent, _f.App.OSDescription)
            {
                QRequestAPIURL = _f.App.SPOTAPIClient.QRequestAPIURL,
                AccountKey = _f.App.SPOTAPIClient.AccountKey,
                SecurityID = _f.App.SPOTAPIClient.SecurityID
            };
            client.SetRequestFactory(_f.App.HTTPWebRequestFactory);

            var widget = await client.GetWidgetMetadata(new GetWidgetMetadataArgs
            {
                Login = new LoginArgs { User = Jane, Password = JanePassword },
                Params = new GetInvoiceListArgs { FilterTypeID = (int)InvoiceFilterType.ReadyDelivery }
            });
            Assert.Equal("Doe, Jane", widget.LoginResult.CustomerName);
            Assert.Contains(MainStore, widget.StoreIDs);
        }

        [Fact]
        public async Task Address_lookup_autocomplete_and_check()
        {
            var addresses = _f.App.Services.Address;
            var oak = (await addresses.GetAddress("oak st")).Single();
            Assert.Equal("62702", oak.Zip);
            Assert.Equal(39.81, oak.Latitude);

            Assert.Equal("200 Tower Ave", (await addresses.GetAutocomplete("tower")).Single().Address.Address1);
            Assert.Equal("9 Lake Rd", (await addresses.GetAddress(new AutocompletePrediction { PlaceID = "place-lake-9" })).Address1);

            oak.Address2 = "Apt 1";
            var checkedAddress = await addresses.CheckAddress(oak, false);
            Assert.Equal("Apt 1", checkedAddress.Address2);
            Assert.Equal(-89.65, checkedAddress.Longitude);

            // the route check refuses an address outside every route zone
            var lake = new AddressModel { Address1 = "9 Lake Rd", City = "Springfield", State = "IL", Zip = "62704" };
            await Assert.ThrowsAsync<SPOTAPIException>(() => addresses.CheckAddress(lake, false));
            Assert.Equal(-89.68, (await addresses.CheckAddress(lake, true)).Longitude);
        }

        [Fact]
        public async Task Wrong_password_is_a_login_exception()
        {
            var wrong = await Assert.ThrowsAsync<SPOTAPILoginException>(() => _customers.Login(Jane, "wrong"));
            Assert.Equal("Invalid user or password", wrong.MessageDetails);
            Assert.False(await _customers.IsAuthenticated());
        }

        [Fact]
        public async Task Failed_reply_is_an_api_exception_with_the_server_message()
        {
            await LoginJane();
            var failed = await Assert.ThrowsAsync<SPOTAPIException>(() => _customers.AddGiftCards(new AddGiftCardModel { Number = "NO-SUCH-CARD" }));
            Assert.Equal("Gift card not found", failed.Message);
            var noStop = await Assert.ThrowsAsync<SPOTAPIException>(() => _customers.SaveServicePlanCustomer(new ServicePlanStopMultiCustomer { ServicePlanStopID = Guid.NewGuid() }));
            Assert.Equal("Route stop not found", noStop.Message);
        }

        [Fact]
        public async Task Server_down_gives_cached_data_or_a_network_exception()
        {
            await Last<List<StateModel>>(h => _customers.GetStates(h, CachePolicy.CachedAndActualData));
            var url = _f.App.SPOTAPIClient.QRequestAPIURL;
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            _f.App.SPOTAPIClient.QRequestAPIURL = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}/q";
            probe.Stop();
            try
            {
                var results = new List<List<StateModel>>();
                await _customers.GetStates(results.Add, CachePolicy.CachedAndActualData);
                Assert.Contains(results.Single(), s => s.Key == "IL");

                _f.App.SPOTAPIManager.ClearCache();
                await Assert.ThrowsAsync<SPOTAPINetworkConnectException>(() => _customers.GetStates(s => { }, CachePolicy.CachedAndActualData));
            }
            finally
            {
                _f.App.SPOTAPIClient.QRequestAPIURL = url;
            }
        }
    }
}
