// Stand-in for the SPOT API (POST /q), APIT (POST /t) and Clearent token (POST /rest/v2/tokens) servers:
// a small HTTP server on 127.0.0.1 working on in-memory data seeded from data.json. Licensing requests always refuse.
// Start: dotnet run --project stubs/SPOTServer -- <port> [data file]; in-process: Server.Start(port).
using System;
using System.Buffers.Binary;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json.Nodes;
using System.Text.RegularExpressions;
using System.Threading;

namespace SPOTServer;

public sealed class Server : IDisposable
{
	class Session { public string ID, CustomerID; public JsonObject User; }
	class Fail : Exception { public Fail(string message) : base(message) { } }

	static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
	static readonly string[] SummaryFields = { "InvoiceID", "InvoiceKey", "SPAccountNodeID", "CurrentStatusID", "Voided", "PromisedDate", "Price", "Balance", "DepartmentGroupName", "DropoffDateTime", "ReadyDateTime", "SoldDateTime", "ServiceType", "RouteID", "RouteName", "LockerID", "LockerName", "OnStorageConveyor" };
	static readonly string[] CustomerFields = { "FirstName", "LastName", "Birthdate", "EmailAddress", "EmailAddress2", "EmailAddress3", "EmailAddress4", "Password", "CleaningInstructions", "Locker", "LockerPIN", "BuildingName", "Title", "StatementDestination", "ReferralSource", "PrimaryAddress", "BillingAddress", "DeliveryAddress", "PrimaryGeoLocation", "BillingGeoLocation", "DeliveryGeoLocation", "Phones", "Preferences", "CustomerRouteInfo", "CustomFields" };
	static readonly Dictionary<string, string> Lists = new Dictionary<string, string> { ["GetSettings"] = "Settings", ["GetStates"] = "States", ["StoreList"] = "Stores", ["GetPreferences"] = "Preferences", ["GetNotifications"] = "Notifications", ["GetCreditCardSettings"] = "CreditCardSettings" };

	readonly HttpListener _listener = new HttpListener();
	readonly Dictionary<string, Session> _sessions = new Dictionary<string, Session>();
	readonly Dictionary<string, string> _codes = new Dictionary<string, string>();   // phone digits -> SMS login code; reset key -> customer
	readonly Random _random = new Random();
	int _instanceNumber;

	/// <summary>The in-memory data, as seeded from data.json and changed by the requests.</summary>
	public JsonObject Data { get; }
	/// <summary>E-mail and SMS messages the server sends (printed, not delivered).</summary>
	public List<string> Outbox { get; } = new List<string>();

	Server(JsonObject data) { Data = data; }

	public static Server Start(int port, string dataFile = null)
	{
		string json;
		if (dataFile != null) json = File.ReadAllText(dataFile);
		else using (var r = new StreamReader(typeof(Server).Assembly.GetManifestResourceStream("SPOTServer.data.json"))) json = r.ReadToEnd();
		var server = new Server(Seed(JsonNode.Parse(json)).AsObject());
		server._listener.Prefixes.Add($"http://127.0.0.1:{port}/");
		server._listener.Start();
		new Thread(server.Loop) { IsBackground = true }.Start();
		return server;
	}

	public static void Main(string[] args)
	{
		int port = args.Length > 0 ? int.Parse(args[0]) : 5099;
		Start(port, args.Length > 1 ? args[1] : null);
		Console.WriteLine($"SPOTServer listening on http://127.0.0.1:{port}/ (q, t, rest/v2/tokens). Ctrl+C stops it.");
		Thread.Sleep(Timeout.Infinite);
	}

	public void Dispose() { try { _listener.Close(); } catch (ObjectDisposedException) { } }

	// Dates in the data file are written relative to today: "today", "today-5", "today+2".
	static JsonNode Seed(JsonNode node)
	{
		if (node is JsonObject o) foreach (var k in o.Select(p => p.Key).ToList()) o[k] = Seed(o[k]);
		else if (node is JsonArray a) for (int i = 0; i < a.Count; i++) a[i] = Seed(a[i]);
		else if (node is JsonValue v && v.TryGetValue(out string s) && Regex.Match(s, @"^today([+-]\d+)?$") is var m && m.Success)
			return DateTime.Today.AddHours(10).AddDays(m.Groups[1].Success ? int.Parse(m.Groups[1].Value) : 0).ToString("s");
		return node?.DeepClone();
	}

	void Loop()
	{
		while (_listener.IsListening)
		{
			HttpListenerContext ctx;
			try { ctx = _listener.GetContext(); } catch (Exception) { return; }
			try { lock (_sessions) Handle(ctx); }
			catch (Exception e) { Console.WriteLine(e); try { ctx.Response.Abort(); } catch (Exception) { } }
		}
	}

	void Handle(HttpListenerContext ctx)
	{
		string body, reply = "";
		int status = 200;
		using (var r = new StreamReader(ctx.Request.InputStream, Encoding.UTF8)) body = r.ReadToEnd();
		var path = ctx.Request.Url.AbsolutePath.TrimEnd('/').ToLowerInvariant();
		if (ctx.Request.HttpMethod != "POST") status = 405;
		else if (path == "/q" || path == "/t") reply = Envelope(body, path == "/t");
		else if (path == "/rest/v2/tokens") reply = Clearent(ctx.Request, body, out status);
		else status = 404;

		var bytes = Encoding.UTF8.GetBytes(reply);
		ctx.Response.StatusCode = status;
		ctx.Response.ContentType = "application/json";
		if ((ctx.Request.Headers["Accept-Encoding"] ?? "").Contains("gzip"))
		{
			var ms = new MemoryStream();
			using (var gz = new GZipStream(ms, CompressionLevel.Fastest)) gz.Write(bytes, 0, bytes.Length);
			bytes = ms.ToArray();
			ctx.Response.AddHeader("Content-Encoding", "gzip");
		}
		ctx.Response.ContentLength64 = bytes.Length;
		ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
		ctx.Response.Close();
	}

	// The envelope of both APIs: {RequestType, AccountKey, SessionID, Body = base64 JSON} in, {Failed, Message, ReturnObject…} out.
	string Envelope(string text, bool apit)
	{
		JsonObject env, args;
		try
		{
			env = JsonNode.Parse(text).AsObject();
			var b = S(env["Body"]);
			args = string.IsNullOrEmpty(b) ? new JsonObject() : JsonNode.Parse(Encoding.UTF8.GetString(Convert.FromBase64String(b))) as JsonObject ?? new JsonObject();
		}
		catch (Exception) { return Reply(apit, "Request not recognized", null); }
		if (S(env["AccountKey"]) != S(Data["Account"]["AccountKey"]))
			return apit ? "Unable to load account." : Reply(false, "Unable to load account.", null);
		var type = S(env["RequestType"]);
		Console.WriteLine((apit ? "/t " : "/q ") + type);
		try
		{
			_sessions.TryGetValue(S(env["SessionID"]) ?? "", out var session);
			return Reply(apit, null, apit ? Apit(type, args, session) : Q(type, args, session, env));
		}
		catch (Fail f) { return Reply(apit, f.Message, null); }
	}

	static string Reply(bool apit, string error, JsonNode result)
	{
		var o = new JsonObject { ["Version"] = "1.0", ["Failed"] = error != null, ["Message"] = error ?? "" };
		if (apit) { o["HostName"] = "127.0.0.1"; o["StatusCode"] = error == null ? 200 : 400; }
		else { o["MessageDetails"] = ""; o["MessageHtml"] = ""; }
		if (error == null) o["ReturnObject"] = result;
		return o.ToJsonString();
	}

	string NewSession(string customerId = null, JsonObject user = null)
	{
		var s = new Session { ID = Guid.NewGuid().ToString("N"), CustomerID = customerId, User = user };
		_sessions[s.ID] = s;
		return s.ID;
	}

	// SPOT API (/q)
	JsonNode Q(string type, JsonObject a, Session s, JsonObject env)
	{
		if (type == "GetToken" || type == "GetWidgetMetadata")
		{
			if (S(env["SecurityID"]) != S(Data["Account"]["SecurityID"])) throw new Fail("Invalid security ID");
			if (type == "GetToken") return new JsonObject { ["SessionID"] = NewSession(), ["UserAgent"] = S(env["UserAgent"]) };
			var login = a["Login"] ?? new JsonObject();
			var wc = Authenticate(S(login["User"]), S(login["Password"]), S(login["AuthProvider"]), S(login["AuthToken"]));
			var orders = Listed(wc, a["Params"] ?? new JsonObject()).ToList();
			return new JsonObject
			{
				["Message"] = $"{orders.Count} order(s)", ["StoreIDs"] = Strs(orders.Select(i => S(i["SPAccountNodeID"])).Distinct()),
				["LoginResult"] = LoginResult(wc, _sessions[NewSession(S(wc["CustomerID"]))], S(env["UserAgent"]))
			};
		}
		if (s == null) throw new Fail("Invalid or expired session");
		var c = Find("Customers", "CustomerID", s.CustomerID);
		if (Lists.TryGetValue(type, out var list)) return Data[list].DeepClone();
		switch (type)
		{
			case "Login":
				c = Authenticate(S(a["Login"]), S(a["Password"]), S(a["AuthProvider"]), S(a["AuthToken"]));
				s.CustomerID = S(c["CustomerID"]);
				return LoginResult(c, s, S(env["UserAgent"]));
			case "Logoff": _sessions.Remove(s.ID); return Ok;
			case "Ping": return Ok;
			case "GetNotificationsV2":
				var n = Objs("Notifications").ToList();
				return new JsonObject
				{
					["NotificationMethods"] = Arr(n.GroupBy(x => S(x["MethodName"])).Select(g => new JsonObject { ["ID"] = S(g.First()["MethodID"]), ["Name"] = g.Key, ["Description"] = S(g.First()["MethodDescription"]) })),
					["NotificationTypes"] = Arr(n.GroupBy(x => S(x["Name"])).Select(g => new JsonObject
						{ ["Name"] = g.Key, ["AllowedMethods"] = Strs(g.Select(x => S(x["MethodName"]))), ["DefaultMethods"] = Strs(g.Where(x => B(x["DefaultValue"])).Select(x => S(x["MethodName"]))) }))
				};
			case "GetFranchiseStoreList": return Arr(Objs("Stores").Where(x => S(a["FranchiseKey"]) == null || Same(x["FranchiseKey"], a["FranchiseKey"])).Select(x => Public(x)));
			case "GetFranchiseConstituentAppSettings": return Arr(Objs("FranchiseAppSettings").Where(x => Same(x["AppKey"], a["ConstituentAppInstanceLexicalKey"])).Select(x => Public(x)));
			case "GetLocalitySettings":
				return (Find("LocalitySettings", "LocalityNameShort", S(a["LocalityOverride"]) ?? S(Data["Account"]["Locality"])) ?? throw new Fail("Locality not found")).DeepClone();
			case "GetPriceTable":
				return (Find("PriceTables", "Name", S(a["PriceTableName"]) ?? S(c?["PriceTable"]) ?? "Standard") ?? throw new Fail("Price table not found"))["Departments"].DeepClone();
			case "GetDeliveryZones": return Arr(Objs("Routes").Select(RouteInfo));
			case "GetRecommendedRoute":
				var at = S(a["EntryMode"]) == "Address" ? Geocode(a["Address"])?["Location"] : a["Location"];
				var route = at == null ? null : RouteAt(D(at["Latitude"]), D(at["Longitude"]));
				return route == null ? null : D(a["TypeToReturn"]) == 0 ? route["RouteID"].DeepClone() : RouteInfo(route);
			case "CheckAddress":
				var place = Geocode(a) ?? throw new Fail("Address could not be verified");
				if (!B(a["DisableRouteCheck"]) && RouteAt(D(place["Location"]["Latitude"]), D(place["Location"]["Longitude"])) == null) throw new Fail("Address is outside of the service area");
				place = Public(place, "PlaceID");
				place["Address"]["Address2"] = S(a["Address2"]);
				return place;
			case "PartialAddressLookup":
			case "AddressLookup":
				var found = Objs("Addresses").Where(p => Contains(Text(p["Address"]), S(a["Input"]))).Take(D(a["MaximumResponses"]) > 0 ? (int)D(a["MaximumResponses"]) : 99).Select(p => Public(p, "PlaceID"));
				return type == "AddressLookup" ? found.FirstOrDefault() ?? throw new Fail("Address not found") : Arr(found);
			case "GoogleAddressLookupAutocomplete":
				return Arr(Objs("Addresses").Where(p => Contains(Text(p["Address"]), S(a["Input"]))).Select(p => new JsonObject { ["Text"] = Text(p["Address"]), ["PlaceID"] = S(p["PlaceID"]) }));
			case "GoogleAddressLookupPlaceDetails":
				return Public(Find("Addresses", "PlaceID", S(a["PlaceID"])) ?? throw new Fail("Place not found"), "PlaceID");
			case "CheckEmail":
				if (Find("Customers", "EmailAddress", S(a["EmailAddress"])) != null) throw new Fail("Email address is already in use");
				return Ok;
			case "ValidateEmail":
				var valid = Regex.IsMatch(S(a["EmailAddress"]) ?? "", @"^[^@\s]+@[^@\s]+\.[^@\s]+$");
				return new JsonObject { ["Message"] = valid ? "" : "Invalid email address", ["Vaild"] = valid };
			case "ValidatePhoneNumber":
				if (Digits(S(a["PhoneNumber"])).Length < 10) throw new Fail("Invalid phone number");
				if (D(a["Mode"]) == 0 && ByPhone(S(a["PhoneNumber"])) is JsonObject owner && owner != c) throw new Fail("Phone number is already in use");
				return Ok;
			case "ReferralExists":
				if (Find("Referrals", "EmailAddress", S(a["EmailAddress"])) != null) throw new Fail("This person has already been referred");
				return Ok;
			case "RememberPasswordRequest":
				var rc = Find("Customers", "EmailAddress", S(a["EmailAddress"])) ?? throw new Fail("Email address not found");
				var key = Guid.NewGuid().ToString("N");
				_codes[key] = S(rc["CustomerID"]);
				if (B(a["SendEmail"])) Send(S(rc["EmailAddress"]), $"Password reset: {(S(a["ResetFinishURL"]) ?? "").TrimEnd('/')}/{key}");
				return new JsonObject { ["EmailAddress"] = S(rc["EmailAddress"]), ["IPAddress"] = S(a["IPAddress"]), ["RememberKey"] = B(a["SendEmail"]) ? null : key, ["SendEmail"] = B(a["SendEmail"]) };
			case "RememberPasswordFinish":
				if (!_codes.Remove(S(a["RememberKey"]) ?? "", out var resetId)) throw new Fail("Invalid or expired password reset key");
				SetPassword(Find("Customers", "CustomerID", resetId), S(a["NewPassword"]));
				return Ok;
			case "GenerateMobileLoginCode":
				var phone = Digits(S(a["PhoneNumber"]));
				if (ByPhone(phone) == null) return new JsonObject { ["Success"] = false, ["Message"] = "No customer has this mobile number" };
				Send(phone, "Your login code is " + (_codes[phone] = _random.Next(100000, 1000000).ToString(Inv)));
				return new JsonObject { ["Success"] = true, ["Message"] = "A login code was sent" };
			case "ValidateMobileLoginCode":
			case "ResetWithMobileLoginCode":
				var mc = ByPhone(S(a["PhoneNumber"]));
				if (mc == null || !_codes.TryGetValue(Digits(S(a["PhoneNumber"])), out var code) || code != S(a["MobileLoginCode"]))
					return new JsonObject { ["Success"] = false, ["Message"] = "Invalid login code" };
				if (type == "ResetWithMobileLoginCode" && Find("Customers", "EmailAddress", S(a["EmailAddress"])) is JsonObject taken && taken != mc)
					return new JsonObject { ["Success"] = false, ["Message"] = "Email address is already in use" };
				_codes.Remove(Digits(S(a["PhoneNumber"])));
				if (type == "ResetWithMobileLoginCode" && !string.IsNullOrEmpty(S(a["EmailAddress"]))) mc["EmailAddress"] = S(a["EmailAddress"]);
				if (type == "ResetWithMobileLoginCode" && !string.IsNullOrEmpty(S(a["Password"]))) SetPassword(mc, S(a["Password"]));
				var result = new JsonObject { ["Success"] = true, ["Message"] = "", ["CustomerInfo"] = new JsonObject
					{ ["CustomerID"] = S(mc["CustomerID"]), ["CustomerKey"] = S(mc["CustomerKey"]), ["Name"] = S(mc["Name"]), ["EmailAddress"] = S(mc["EmailAddress"]), ["StoreName"] = StoreName(mc["AccountNodeID"]) } };
				var token = Guid.NewGuid().ToString("N");
				if (B(a["GenerateAuthorizationToken"])) { mc["AuthTokens"]["SPOT"] = token; result["AuthorizationToken"] = token; }
				return result;
			case "SaveSignupAttempt":
				var attemptId = S(a["SignupAttemptID"]) ?? Guid.NewGuid().ToString();
				a["SignupAttemptID"] = attemptId;
				Replace("SignupAttempts", Find("SignupAttempts", "SignupAttemptID", attemptId), a);
				return new JsonObject { ["SignupAttemptID"] = attemptId };
			case "Signup_VELRENIA":
				// A promo code gives the new customer its award's coupon and a referral code is recorded for the code's customer, as
				// IssueAward and CreateReferralRequest do; an unknown code refuses the sign-up before anything is saved.
				var award = string.IsNullOrEmpty(S(a["AwardID"])) ? null : Find("Awards", "ID", S(a["AwardID"])) ?? throw new Fail("Award not found");
				var referrer = string.IsNullOrEmpty(S(a["ReferralCode"])) ? null : Find("Customers", "ReferralCode", S(a["ReferralCode"])) ?? throw new Fail("Referral code not found");
				SaveCustomer(null, a);
				var joined = Find("Customers", "EmailAddress", S(a["EmailAddress"]));
				if (award != null) IssueAward(joined, S(award["ID"]));
				if (referrer != null) Record("Referrals", new JsonObject { ["EmailAddress"] = S(a["EmailAddress"]), ["FirstName"] = S(a["FirstName"]), ["LastName"] = S(a["LastName"]), ["ReferralCode"] = S(a["ReferralCode"]) }, S(referrer["CustomerID"]));
				return Ok;
			case "GiftCardBalance": return GiftCard(Find("GiftCards", "GiftCardBarcode", S(a["GiftCardNumber"])) ?? throw new Fail("Gift card not found"));
			case "RetrieveLockerBanks": return LockerBanks(a, c);
			case "RetrieveLockerBank": return Public(Find("LockerBanks", "ID", S(a["LockerID"])) ?? throw new Fail("Locker bank not found"));
			case "RetrieveMultiCustomerStopsByAddress":
				return Arr(Objs("ServicePlanStops").Where(p => Same(p["Address"]["Address1"], a["Address1"]) && Same(p["Address"]["Zip"], a["Zip"])).Select(p => Public(p)));
		}

		if (c == null) throw new Fail("Customer login required");
		var id = S(c["CustomerID"]);
		switch (type)
		{
			case "CustomerDetailNoBarcodes":
			case "CustomerDetail":
				var view = Public(c);
				if (type == "CustomerDetail") view["CustomerKeyBarcode"] = Barcode(S(c["CustomerKey"]));
				view["StoreName"] = StoreName(c["AccountNodeID"]);
				view["InProcessOrderCount"] = Invoices(c).Count(i => D(i["CurrentStatusID"]) == 128);
				view["ReadyOrderCount"] = Invoices(c).Count(i => D(i["CurrentStatusID"]) == 129);
				return view;
			case "SaveCustomer": return SaveCustomer(c, a);
			case "ChangePassword":
				if (S(a["OldPassword"]) != S(c["Password"])) throw new Fail("Invalid user or password");
				if (string.IsNullOrEmpty(S(a["NewPassword"]))) throw new Fail("A new password is required");
				SetPassword(c, S(a["NewPassword"]));
				return Ok;
			case "SetPushToken":
				if (!Same(a["CustomerID"], c["CustomerID"])) throw new Fail("Customer does not match the session");
				Replace("PushTokens", Objs("PushTokens").FirstOrDefault(p => Same(p["CustomerID"], a["CustomerID"]) && Same(p["ApplicationID"], a["ApplicationID"]) && Same(p["Platform"], a["Platform"])), a);
				return Ok;
			case "NotifyPickup":
				if (Find("Stores", "StoreID", S(a["StoreID"])) == null) throw new Fail("Store not found");
				return Record("PickupNotices", a, id);
			case "SaveCustomerFeedback": return Record("Feedback", a, id);
			case "CancellationRequest": return Record("Cancellations", a, id);
			case "SendEmail":
				Send(S(Data["Settings"]["CustomerConnectSettings"]["Email"]["Manager Email"]), $"{S(a["Subject"])}: {S(a["Body"])} (from {S(c["EmailAddress"])})");
				return Ok;
			case "IssueAward":
				// A coupon of the customer's named by its barcode is redeemed; else the award (a promo code) is issued.
				if (Objs("Coupons").FirstOrDefault(x => Same(x["CustomerID"], c["CustomerID"]) && Same(x["Barcode"], a["ID"]) && x["RedemptionDateTime"] == null) is JsonObject owned)
				{
					owned["RedemptionDateTime"] = DateTime.Now.ToString("s");
					return Ok;
				}
				return IssueAward(c, S(a["ID"]));
			case "CreateReferralRequest":
				if (Find("Customers", "ReferralCode", S(a["ReferralCode"])) == null) throw new Fail("Referral code not found");
				if (Find("Customers", "EmailAddress", S(a["EmailAddress"])) != null) throw new Fail("Email address is already in use");
				if (B(a["SendEmail"])) Send(S(a["EmailAddress"]), $"{S(c["FirstName"])} invites you: referral code {S(a["ReferralCode"])}");
				return Record("Referrals", a, id);
			case "GetCoupons":
				return Coupons(c, x => B(a["IncludeHistory"]) || (x["RedemptionDateTime"] == null && (x["ExpirationDateTime"] == null || Date(x["ExpirationDateTime"]) > DateTime.Now)));
			case "GetRedeemedCouponsHistory": return Coupons(c, x => x["RedemptionDateTime"] != null);
			case "GetCouponImage":
				var image = Objs("Coupons").FirstOrDefault(x => Same(x["CustomerID"], c["CustomerID"]) && Same(x["ID"], a["CouponInstanceID"])) ?? throw new Fail("Coupon not found");
				return new JsonObject { ["CouponInstanceID"] = S(image["ID"]), ["ImageBase64"] = S(image["ImageBase64"]), ["DisplayImageVersionKey"] = S(image["DisplayImageVersionKey"]) };
			case "InvoicesList":
				return Arr(Listed(c, a).Select(Summary));
			case "InvoicesByGarment": return Arr(Invoices(c).Where(i => i["Items"].AsArray().Any(x => Same(x["HSL"], a["Barcode"]))).Select(Summary));
			case "InvoiceDetail":
				return Detail(Invoice(c, a["InvoiceId"]));
			case "CloseInvoice":
				var closing = Invoice(c, a["InvoiceID"]);
				if (D(closing["Balance"]) > 0) throw new Fail("The invoice has a balance");
				closing["CurrentStatusID"] = 130;
				closing["SoldDateTime"] = DateTime.Now.ToString("s");
				return Ok;
			case "GetReadyOrdersSummary":
			case "CheckScheduleDelivery":
				var ready = Arr(Invoices(c).Where(i => D(i["CurrentStatusID"]) == 129 && S(i["ServiceType"]) == (S(a["ServiceType"]) ?? "C")).Select(Summary));
				var canSchedule = c["RouteID"] != null && ready.Count > 0;
				if (type == "CheckScheduleDelivery") return new JsonObject { ["CanScheduleDelivery"] = canSchedule, ["Invoices"] = B(a["ReturnOrders"]) ? ready : null };
				return new JsonObject
				{
					["Invoices"] = new JsonObject { ["Message"] = $"{ready.Count} order(s) ready", ["Invoices"] = ready },
					["Delivery"] = new JsonObject { ["CanScheduleDelivery"] = canSchedule, ["Invoices"] = ready.DeepClone() },
					["Lockers"] = LockerOrders(c)
				};
			case "ConvertToDelivery":
				var toRoute = Find("Routes", "RouteID", S(a["RouteID"])) ?? throw new Fail("Route not found");
				c["RouteID"] = S(toRoute["RouteID"]);
				c["RouteName"] = S(toRoute["RouteName"]);
				c["CustomerRouteInfo"] = new JsonObject { ["PickupType"] = D(a["PickupType"]), ["DeliveryType"] = D(a["DeliveryType"]) };
				foreach (var i in Invoices(c).Where(i => D(i["CurrentStatusID"]) == 129 && S(i["ServiceType"]) == "C"))
				{
					i["ServiceType"] = "D";
					i["RouteID"] = S(toRoute["RouteID"]);
					i["RouteName"] = S(toRoute["RouteName"]);
				}
				return Ok;
			case "CheckPaymentStatus":
				var card = PrimaryCard(c);
				var types = new JsonArray(new JsonObject { ["PaymentType"] = "Cash Credit", ["AvailableAmount"] = D(c["CashCreditBalance"]) });
				if (card != null) types.Add(new JsonObject { ["PaymentType"] = "Credit Card", ["AvailableAmount"] = Math.Max(0, D(a["Amount"]) - D(c["CashCreditBalance"])) });
				return new JsonObject { ["AmountWillClear"] = card != null || D(c["CashCreditBalance"]) >= D(a["Amount"]), ["PaymentTypes"] = types };
			case "PayCustomerOrders": return Pay(c, a);
			case "GiftCardRedeem":
				var gift = Find("GiftCards", "GiftCardBarcode", S(a["GiftCardNumber"])) ?? throw new Fail("Gift card not found");
				if (gift["CustomerID"] != null && !Same(gift["CustomerID"], c["CustomerID"])) throw new Fail("Gift card is already registered to another customer");
				gift["CustomerID"] = id;
				gift["Active"] = true;
				gift["ActivationDateTime"] ??= DateTime.Now.ToString("s");
				gift["TransactionID"] = D(gift["TransactionID"]) + 1;
				return GiftCard(gift);
			case "RetrieveGiftCards": return Arr(Objs("GiftCards").Where(g => Same(g["CustomerID"], c["CustomerID"])).Select(GiftCard));
			case "RequestVisits": return Visits(c, D(a["AddressTypeID_Visit"]));
			case "PickupRequest":
			case "DeliveryRequest":
				a["ScheduledVisitID"] = Guid.NewGuid().ToString();
				a["Kind"] = type;
				Record("Requests", a, id);
				return type == "DeliveryRequest" ? new JsonObject { ["DeliveryId"] = S(a["ScheduledVisitID"]) }
					: new JsonObject { ["PickupID"] = S(a["ScheduledVisitID"]), ["TransactionNumber"] = Objs("Requests").Count() };
			case "DeletePickup":
				var visit = Objs("Requests").FirstOrDefault(r => Same(r["ScheduledVisitID"], a["ScheduledVisitID"]) && Same(r["CustomerID"], c["CustomerID"])) ?? throw new Fail("Scheduled visit not found");
				Replace("Requests", visit, null);
				return S(visit["ScheduledVisitID"]);
			case "PostLockerEvent": return LockerEvent(c, a);
			case "RetrieveLockerOrders2": return LockerOrders(c);
			case "RetrieveServicePlanCustomers":
				return Arr(Objs("ServicePlanCustomers").Where(p => Same(p["ServicePlanStopID"], a["ServicePlanStopID"]) || Same(p["ID"], a["ServicePlanCustomerID"])).Select(p => Public(p)));
			case "SaveServicePlanCustomer":
				if (Find("ServicePlanStops", "RouteStopID", S(a["ServicePlanStopID"])) == null) throw new Fail("Route stop not found");
				foreach (var k in new[] { "ID", "CustomerID" }) if (S(a[k]) == null || S(a[k]) == Guid.Empty.ToString()) a[k] = k == "ID" ? Guid.NewGuid().ToString() : id;
				Replace("ServicePlanCustomers", Find("ServicePlanCustomers", "ID", S(a["ID"])), a);
				return S(a["ID"]);
		}
		throw new Fail("Unknown request type " + type);
	}

	JsonObject Authenticate(string login, string password, string provider, string token)
	{
		if (!string.IsNullOrEmpty(provider))
			return Objs("Customers").FirstOrDefault(x => token != null && S(x["AuthTokens"]?[provider]) == token) ?? throw new Fail("Unable to verify auth token.");
		var c = Find("Customers", "EmailAddress", login);
		if (c == null || S(c["Password"]) != password) throw new Fail("Invalid user or password");
		return c;
	}

	// The password fields come from the customer's record; those it lacks are left out (no comment, no expiry, no change needed).
	JsonObject LoginResult(JsonObject c, Session s, string userAgent)
	{
		var o = new JsonObject
		{
			["CustomerID"] = S(c["CustomerID"]), ["CustomerName"] = S(c["Name"]), ["CustomerStoreID"] = S(c["AccountNodeID"]), ["CustomerStoreName"] = StoreName(c["AccountNodeID"]),
			["IsAr"] = B(c["IsAR"]), ["IsRoute"] = c["RouteID"] != null, ["SessionID"] = s.ID, ["UserAgent"] = userAgent
		};
		foreach (var k in new[] { "PasswordComment", "PasswordExpires", "ChangePassword" }) if (c[k] != null) o[k] = c[k].DeepClone();
		return o;
	}

	// A new password ends the record's call for a change.
	static void SetPassword(JsonObject c, string password)
	{
		c["Password"] = password;
		foreach (var k in new[] { "PasswordComment", "PasswordExpires", "ChangePassword" }) c.Remove(k);
	}

	// Signup_VELRENIA (c null) creates the customer, SaveCustomer updates it; card numbers are Luhn-checked, card tokens must be Clearent's.
	JsonNode SaveCustomer(JsonObject c, JsonObject a)
	{
		var other = Find("Customers", "EmailAddress", S(a["EmailAddress"]));
		if (other != null && other != c) throw new Fail("Email address is already in use");
		if (c == null)
		{
			var provider = S(a["AuthProvider"]?["AuthProvider"]);
			if (S(a["EmailAddress"]) == null || (S(a["Password"]) == null && provider == null)) throw new Fail("Email address and password are required");
			var n = (Objs("Customers").Count() + 1001).ToString(Inv);
			c = new JsonObject
			{
				["CustomerID"] = Guid.NewGuid().ToString(), ["CustomerKey"] = "C" + n, ["CustomerKeyBarcode"] = "C" + n, ["ReferralCode"] = "REF" + n, ["AccountNodeID"] = S(Objs("Stores").First()["StoreID"]),
				["PriceTable"] = "Standard", ["SignupDate"] = DateTime.Now.ToString("s"), ["RequestState"] = "", ["CreditCards"] = new JsonArray(), ["AuthTokens"] = new JsonObject()
			};
			if (provider != null) c["AuthTokens"][provider] = S(a["AuthProvider"]["AuthToken"]);
			Replace("Customers", null, c);
		}
		foreach (var k in CustomerFields) if (a[k] != null) c[k] = a[k].DeepClone();
		// The notifications sent for a type are its methods now ("Disabled" turns the type off); other types stay (the profile sends none).
		var notes = (c["Notifications"] ??= new JsonArray()).AsArray();
		var sent = a["Notifications"]?.AsArray() ?? new JsonArray();
		foreach (var x in notes.Where(x => sent.Any(n => Same(x["NotificationTypeName"], n["NotificationTypeName"]))).ToList()) notes.Remove(x);
		foreach (var n in sent)
		{
			notes.Add(n.DeepClone());
			notes[notes.Count - 1]["NotificationValue"] = S(n["NotificationMethodName"]) != "Disabled";
		}
		foreach (var k in new[] { "AccountNodeID", "RouteID" }) if (S(a[k]) != null && S(a[k]) != Guid.Empty.ToString()) c[k] = S(a[k]);
		if (c["RouteID"] != null) c["RouteName"] = S(Find("Routes", "RouteID", S(c["RouteID"]))?["RouteName"]);
		c["Name"] = $"{S(c["LastName"])}, {S(c["FirstName"])}";

		var cards = c["CreditCards"].AsArray();
		foreach (var k in a["CreditCards"]?.AsArray() ?? new JsonArray())
			if (cards.FirstOrDefault(x => Same(x["CardId"], k["CardId"])) is JsonNode card)
				if (B(k["MarkDeleted"])) cards.Remove(card);
				else
				{
					card["SetPrimary"] = B(k["SetPrimary"]);
					if (D(k["CardOrdinal"]) > 0) card["CardOrdinal"] = D(k["CardOrdinal"]);
				}
		foreach (var k in a["CreditCardsToSave"]?.AsArray() ?? new JsonArray())
		{
			var token = S(k["Token"]);
			var number = S(k["Number"]) ?? "";
			var issued = Find("Tokens", "token-id", token);
			if (token == null && !Luhn(number)) throw new Fail("Invalid credit card number");
			if (token != null && issued == null) throw new Fail("Unknown card token");
			if (B(k["SetPrimary"])) foreach (var x in cards) x["SetPrimary"] = false;
			cards.Add(new JsonObject
			{
				["CardId"] = Guid.NewGuid().ToString(), ["CardInfo"] = issued != null ? $"{S(issued["card-type"])} *{S(issued["last-four-digits"])}" : $"{CardType(number)} *{number.Substring(number.Length - 4)}",
				["CardExpiration"] = S(k["Expiration"]), ["FormattedCardExpiration"] = S(k["Expiration"]), ["CardUsage"] = "", ["CardDisabled"] = false,
				["CardOrdinal"] = cards.Select(x => D(x["CardOrdinal"])).DefaultIfEmpty().Max() + 1, ["CardIsToken"] = token != null, ["SetPrimary"] = B(k["SetPrimary"]), ["MarkDeleted"] = false,
				["PostCode"] = S(k["PostCode"])
			});
		}
		c["CreditCards"] = new JsonArray(cards.OrderBy(x => D(x["CardOrdinal"])).Select(x => x.DeepClone()).ToArray());
		return Ok;
	}

	JsonObject IssueAward(JsonObject c, string awardId)
	{
		var award = Find("Awards", "ID", awardId) ?? throw new Fail("Award not found");
		if (Objs("Coupons").Any(x => Same(x["CustomerID"], c["CustomerID"]) && Same(x["AwardID"], award["ID"]))) throw new Fail("Award already issued");
		var coupon = Public(award, "ValidDays");
		coupon["AwardID"] = coupon["ID"].DeepClone();
		coupon["ID"] = Guid.NewGuid().ToString();
		coupon["AwardedDateTime"] = DateTime.Now.ToString("s");
		coupon["ExpirationDateTime"] = DateTime.Today.AddDays((double)D(award["ValidDays"])).ToString("s");
		return Record("Coupons", coupon, S(c["CustomerID"]));
	}

	JsonArray Coupons(JsonObject c, Func<JsonObject, bool> filter) =>
		Arr(Objs("Coupons").Where(x => Same(x["CustomerID"], c["CustomerID"]) && filter(x)).Select(x => Public(x, "CustomerID", "ImageBase64", "AwardID")));

	IEnumerable<JsonObject> Invoices(JsonObject c) => Objs("Invoices").Where(i => Same(i["CustomerID"], c["CustomerID"]));

	JsonObject Invoice(JsonObject c, JsonNode id) => Invoices(c).FirstOrDefault(i => Same(i["InvoiceID"], id)) ?? throw new Fail("Invoice not found");

	// The customer's invoices of a GetInvoiceListArgs: its filter, dropped off from StartDate through EndDate (where given).
	IEnumerable<JsonObject> Listed(JsonObject c, JsonNode a) => Invoices(c).Where(i => Matches(i, (int)D(a["FilterTypeID"]))
		&& Date(i["DropoffDateTime"]) >= Date(a["StartDate"]) && (a["EndDate"] == null || Date(i["DropoffDateTime"]) < Date(a["EndDate"]).AddDays(1)));

	// FilterTypeID flags: 1 ready on the rack, 2 and 4 in process, 8 sold or closed, 128 also ready for delivery or locker.
	static bool Matches(JsonObject i, int filter)
	{
		var status = D(i["CurrentStatusID"]);
		if (status == 128) return (filter & 6) != 0;
		if (status == 129) return (filter & 1) != 0 && (S(i["ServiceType"]) == "C" || (filter & 128) != 0);
		return (filter & 8) != 0;
	}

	JsonObject Summary(JsonObject i)
	{
		var o = new JsonObject();
		foreach (var f in SummaryFields) if (i[f] != null) o[f] = i[f].DeepClone();
		o["SPAccountNodeName"] = StoreName(i["SPAccountNodeID"]);
		o["PieceCount"] = i["Items"].AsArray().Sum(x => D(x["PieceCount"]));
		return o;
	}

	// The invoice with its items, totals (items with their adjustments and alterations, less discount and coupons, plus taxes),
	// payments and the locker it waits in; the lists are always there, possibly empty.
	JsonObject Detail(JsonObject i)
	{
		var o = Summary(i);
		var items = i["Items"].AsArray().OfType<JsonObject>().ToList();
		o["Items"] = Arr(items.Select(x =>
		{
			var item = Public(x, "ID", "HSL", "Category", "PriceLater");
			item["CategoryName"] = S(x["Category"]);
			item["Quantity"] ??= 1;
			foreach (var k in new[] { "Details", "Adjustments", "Alterations", "Comments" }) item[k] ??= new JsonArray();
			return item;
		}));
		decimal Sum(JsonNode list) => list?.AsArray().Sum(x => D(x["Amount"])) ?? 0;
		var subTotal = items.Sum(x => D(x["Price"]) + Sum(x["Adjustments"]) + Sum(x["Alterations"]));
		var discount = D(i["Discount"]?["Amount"]);
		o["SubTotal"] = Money(subTotal);
		o["EnviroTax"] = Money(D(i["EnviroTax"]));
		o["TaxTotal"] = Money(D(i["Tax"]));
		o["Total"] = Money(subTotal - discount - Sum(i["Coupons"]) + D(i["EnviroTax"]) + D(i["Tax"]));
		o["DiscountName"] = S(i["Discount"]?["Name"]);
		o["DiscountTotal"] = Money(discount);
		o["Coupons"] = i["Coupons"]?.DeepClone() ?? new JsonArray();
		o["Payments"] = i["Payments"]?.DeepClone() ?? new JsonArray();
		var locker = Objs("LockerOrders").FirstOrDefault(l => Same(l["InvoiceID"], i["InvoiceID"]));
		o["LockerNumber"] = S(locker?["LockerKey"]);
		o["LockerPIN"] = S(locker?["CustomerLockerPIN"]);
		o["LockerPINType"] = S(locker?["CustomerLockerPINType"]);
		return o;
	}

	JsonNode PrimaryCard(JsonObject c) => c["CreditCards"].AsArray().Where(x => !B(x["CardDisabled"])).OrderBy(x => !B(x["SetPrimary"])).FirstOrDefault();

	// Pays the listed invoices as CheckPaymentStatus tells: the cash credit first, the primary card for the rest; each payment goes on its invoice.
	JsonNode Pay(JsonObject c, JsonObject a)
	{
		var card = PrimaryCard(c);
		var left = D(a["Amount"]);
		if (card == null && D(c["CashCreditBalance"]) < left) throw new Fail("No payment method on file");
		var paid = new JsonArray();
		foreach (var invoiceId in (S(a["OrderIDList"]) ?? "").Split(',', StringSplitOptions.RemoveEmptyEntries))
		{
			var i = Invoice(c, invoiceId.Trim());
			var due = Math.Min(left, D(i["Balance"]));
			if (due <= 0) continue;
			left -= due;
			i["Balance"] = Money(D(i["Balance"]) - due);
			var cash = Math.Min(due, D(c["CashCreditBalance"]));
			c["CashCreditBalance"] = D(c["CashCreditBalance"]) - cash;
			foreach (var (tender, amount) in new[] { ("Cash Credit", cash), ("Credit Card", due - cash) }.Where(p => p.Item2 > 0))
			{
				paid.Add(new JsonObject { ["InvoiceID"] = S(i["InvoiceID"]), ["Amount"] = amount, ["PaymentType"] = tender });
				(i["Payments"] ??= new JsonArray()).AsArray().Add(new JsonObject
					{ ["AppliedAmount"] = Money(amount), ["DetailField"] = tender == "Credit Card" ? S(card["CardInfo"]) : "", ["StatusDateTime"] = DateTime.Now.ToString("s"), ["TenderTypeToken"] = tender });
			}
		}
		return paid;
	}

	// The customer's route visits by date; a visit the customer asked for (PickupRequest/DeliveryRequest on its date) is scheduled.
	// A visit's Ordinal is its index in its own list, as the client reads the lists by it.
	JsonObject Visits(JsonObject c, decimal addressTypeId)
	{
		var result = new JsonObject { ["PickupVisits"] = new JsonArray(), ["DeliveryVisits"] = new JsonArray(), ["PickupDeliveryAssociationList"] = new JsonArray() };
		if (c["RouteID"] == null) { result["ErrorMessage"] = "Customer is not on a route"; return result; }
		foreach (var v in Objs("Visits").Where(v => Same(v["RouteID"], c["RouteID"])).OrderBy(v => Date(v["ETAStart"])))
		{
			var pickup = S(v["VisitType"]) == "P";
			var request = Objs("Requests").FirstOrDefault(r => Same(r["CustomerID"], c["CustomerID"]) && Date(pickup ? r["PickupDate"] : r["DeliveryDate"]).Date == Date(v["ETAStart"]).Date);
			var o = Public(v, "VisitType");
			o["RouteName"] = S(Find("Routes", "RouteID", S(v["RouteID"]))["RouteName"]);
			o["CustomerIsInRoute"] = true;
			o["CustomerIsScheduled"] = request != null;
			o["ScheduledVisitID"] = S(request?["ScheduledVisitID"]);
			o["Address"] = c["PrimaryAddress"]?.DeepClone() ?? new JsonObject();
			o["Address"]["AddressTypeID"] = addressTypeId;
			o["Location"] = c["PrimaryGeoLocation"]?.DeepClone();
			var visits = result[pickup ? "PickupVisits" : "DeliveryVisits"].AsArray();
			o["Ordinal"] = visits.Count;
			visits.Add(o);
		}
		foreach (var p in result["PickupVisits"].AsArray())
			result["PickupDeliveryAssociationList"].AsArray().Add(new JsonObject
			{
				["PickupVisitOrdinal"] = D(p["Ordinal"]),
				["DeliveryList"] = Arr(result["DeliveryVisits"].AsArray().Where(d => Date(d["ETAStart"]) > Date(p["ETAStart"])).Select(d => new JsonObject { ["DeliveryVisitOrdinal"] = D(d["Ordinal"]) }))
			});
		return result;
	}

	// Lockers: RequestType Locker (by barcode), Nearby (within MaximumDistance metres), Recent/Owners (banks holding the customer's orders).
	JsonArray LockerBanks(JsonObject a, JsonObject c)
	{
		var type = S(a["RequestType"]);
		var mine = Objs("LockerOrders").Where(o => c != null && Same(o["CustomerID"], c["CustomerID"])).Select(o => S(o["LockerBankKey"])).ToList();
		var banks = Objs("LockerBanks").Where(b => B(a["IncludeDisabled"]) || !B(b["Disabled"])).Select(b =>
		{
			var o = Public(b);
			o["Distance"] = D(a["Latitude"]) == 0 ? 0 : Meters(D(a["Latitude"]), D(a["Longitude"]), D(b["Location"]["Latitude"]), D(b["Location"]["Longitude"]));
			if (!B(a["IncludeLockers"])) o.Remove("Lockers");
			return o;
		}).Where(b => type == "Locker" ? Same(b["GlobalNodeKey"], a["BarcodeData"]) || Objs("LockerBanks").Any(x => Same(x["ID"], b["ID"]) && x["Lockers"].AsArray().Any(u => Same(u["GlobalNodeKey"], a["BarcodeData"])))
			: type == "Nearby" ? D(a["MaximumDistance"]) <= 0 || D(b["Distance"]) <= D(a["MaximumDistance"])
			: type == "Recent" || type == "Owners" ? mine.Contains(S(b["LocalNodeKey"])) : true)
			.Where(b => S(a["NameSearchPattern"]) == null || Contains(S(b["LocalNodeKey"]), S(a["NameSearchPattern"]))).OrderBy(b => D(b["Distance"]));
		return Arr(banks.Take(D(a["MaximumEntries"]) > 0 ? (int)D(a["MaximumEntries"]) : 99));
	}

	// Drop-off (D) fills the locker and records an order for each invoice given; pick-up (P) empties it.
	JsonNode LockerEvent(JsonObject c, JsonObject a)
	{
		var bank = Objs("LockerBanks").FirstOrDefault(b => b["Lockers"].AsArray().Any(u => Same(u["ID"], a["LockerID"]))) ?? throw new Fail("Locker not found");
		var unit = bank["Lockers"].AsArray().First(u => Same(u["ID"], a["LockerID"]));
		if (S(a["EventType"]) == "D")
		{
			if (B(unit["Occupied"])) throw new Fail("Locker is occupied");
			unit["Occupied"] = true;
			unit["CustomerID"] = S(c["CustomerID"]);
			foreach (var i in (a["InvoiceIDList"]?.AsArray() ?? new JsonArray()).Select(x => Invoice(c, x)).DefaultIfEmpty())
				Record("LockerOrders", new JsonObject
				{
					["PostedDateTime"] = DateTime.Now.ToString("s"), ["LockerID"] = S(unit["ID"]), ["LockerBankKey"] = S(bank["LocalNodeKey"]), ["LockerKey"] = S(unit["LocalNodeKey"]),
					["LockerBankAddress"] = bank["Address"].DeepClone(), ["LockerBankLocation"] = bank["Location"].DeepClone(), ["CustomerName"] = S(c["Name"]), ["CustomerEmail"] = S(c["EmailAddress"]),
					["CustomerLockerPIN"] = S(c["LockerPIN"]), ["CustomerLockerPINType"] = "Customer", ["Comments"] = S(a["Comments"]), ["InvoiceID"] = S(i?["InvoiceID"]) ?? Guid.Empty.ToString(),
					["InvoiceKey"] = S(i?["InvoiceKey"]), ["InvoicePieceCount"] = i == null ? 0 : D(Summary(i)["PieceCount"]), ["InvoicePrice"] = D(i?["Price"]), ["InvoiceBalance"] = D(i?["Balance"])
				}, S(c["CustomerID"]));
		}
		else if (S(a["EventType"]) == "P")
		{
			if (!Same(unit["CustomerID"], c["CustomerID"])) throw new Fail("Locker is not assigned to this customer");
			unit["Occupied"] = false;
			unit["CustomerID"] = null;
			foreach (var o in Objs("LockerOrders").Where(o => Same(o["LockerID"], unit["ID"])).ToList()) Replace("LockerOrders", o, null);
		}
		else throw new Fail("Unknown locker event");
		return Ok;
	}

	JsonObject LockerOrders(JsonObject c)
	{
		var orders = Objs("LockerOrders").Where(o => Same(o["CustomerID"], c["CustomerID"])).Select(o =>
		{
			var x = Public(o);
			var bank = Find("LockerBanks", "LocalNodeKey", S(o["LockerBankKey"]));
			foreach (var k in new[] { "InteriorDirections", "DropoffInstructions", "PickupInstructions" }) x["LockerBank" + k] = S(bank?[k]);
			x["CustomerPhone"] = Phone(c);
			if (Find("Invoices", "InvoiceID", S(o["InvoiceID"])) is JsonObject i) { x["InvoicePrice"] = D(i["Price"]); x["InvoiceBalance"] = D(i["Balance"]); }
			return x;
		}).ToList();
		return new JsonObject
		{
			["Summary"] = Arr(orders.GroupBy(o => S(o["LockerBankKey"])).Select(g => new JsonObject
			{
				["LockerBankKey"] = g.Key, ["OrderCount"] = g.Count(), ["TotalPieceCount"] = g.Sum(o => D(o["InvoicePieceCount"])), ["TotalPrice"] = g.Sum(o => D(o["InvoicePrice"])),
				["TotalBalance"] = g.Sum(o => D(o["InvoiceBalance"])), ["LockerPINType"] = S(g.First()["CustomerLockerPINType"]), ["LockerPIN"] = S(g.First()["CustomerLockerPIN"])
			})),
			["Orders"] = Arr(orders)
		};
	}

	// An address on one line, as the app writes it ("9 Lake Rd Springfield IL 62704") and looks it up.
	static string Text(JsonNode a) => $"{S(a["Address1"])} {S(a["City"])} {S(a["State"])} {S(a["Zip"])}";

	JsonObject Geocode(JsonNode address) => address == null ? null : Objs("Addresses").FirstOrDefault(p => Same(p["Address"]["Address1"], address["Address1"]) && Same(p["Address"]["Zip"], address["Zip"]));

	// The route whose zone (the RouteCoords polygon) holds the point.
	JsonObject RouteAt(decimal lat, decimal lon) => Objs("Routes").FirstOrDefault(r =>
	{
		var p = r["RouteCoords"].AsArray().OrderBy(x => D(x["Ordinal"])).Select(x => (Lat: D(x["Latitude"]), Lon: D(x["Longitude"]))).ToList();
		bool inside = false;
		for (int i = 0, j = p.Count - 1; i < p.Count; j = i++)
			if ((p[i].Lat > lat) != (p[j].Lat > lat) && lon < (p[j].Lon - p[i].Lon) * (lat - p[i].Lat) / (p[j].Lat - p[i].Lat) + p[i].Lon) inside = !inside;
		return inside;
	});

	JsonObject RouteInfo(JsonObject r)
	{
		var o = Public(r);
		o["DropStoreName"] = StoreName(r["DropStoreID"]);
		o["RouteStoreName"] = StoreName(r["RouteStoreID"]);
		return o;
	}

	static double Meters(decimal lat1, decimal lon1, decimal lat2, decimal lon2)
	{
		double R(decimal d) => (double)d * Math.PI / 180;
		var h = Math.Pow(Math.Sin((R(lat2) - R(lat1)) / 2), 2) + Math.Cos(R(lat1)) * Math.Cos(R(lat2)) * Math.Pow(Math.Sin((R(lon2) - R(lon1)) / 2), 2);
		return 2 * 6371000 * Math.Asin(Math.Sqrt(h));
	}

	// APIT (/t): users log in with password (and PIN); the SPOTTrac requests work on the same stores, routes, invoices and customers.
	JsonNode Apit(string type, JsonObject a, Session s)
	{
		switch (type)
		{
			case "GetToken": return new JsonObject { ["SessionID"] = NewSession() };
			case "GetTokenAndLogin":
				var u = Find("TracUsers", "Username", S(a["Username"]));
				if (u == null || S(u["Password"]) != S(a["Password"]) || (!string.IsNullOrEmpty(S(a["SecondaryLoginPIN"])) && S(a["SecondaryLoginPIN"]) != S(u["PIN"]))) throw new Fail("Login failed.");
				var info = Public(u, "Rights");
				info["SessionID"] = NewSession(null, u);
				return info;
			case "RetrieveLicenseInfoAll":
			case "RegisterDeviceLicense":
			case "SaveToLicenseStore":
				throw new Fail("This device is not licensed: the license server refuses every request.");
		}
		if (s?.User == null) throw new Fail("Invalid or expired session");
		var user = s.User;
		var invoice = Find("Invoices", "InvoiceKey", S(a["InvoiceKey"]));
		var customer = Find("Customers", "CustomerID", S(invoice?["CustomerID"]) ?? S(a["ClientAccountID"]));
		switch (type)
		{
			case "Logoff": _sessions.Remove(s.ID); return Ok;
			case "GetUserSettings": return new JsonObject { ["Rights"] = user["Rights"].DeepClone() };
			case "SPOTTracGetStoreList":
				return Arr(Objs("Stores").Where(x => B(user["Rights"]["System"]["AllowActivityInOtherStores"]) || Same(x["StoreID"], user["PrincipalSPAccountNodeID"])).Select(x => new JsonObject
				{
					["InstanceID"] = S(x["StoreID"]), ["Name"] = S(x["StoreName"]), ["NodeKey"] = S(x["Mnemonic"]), ["NodeNumber"] = S(x["Ordinal"]), ["NodeMnemonic"] = S(x["Mnemonic"]),
					["SPLocalityNodeID"] = S(Find("LocalitySettings", "LocalityNameShort", S(Data["Account"]["Locality"]))["LocalityID"])
				}));
			case "SPOTTracGetSettings":
				if (Find("Stores", "StoreID", S(a["SPAccountNodeID"])) == null) throw new Fail("Store not found");
				return Data["TracStoreSettings"].DeepClone();
			case "SPOTTracGetRouteList":
				return Arr(Objs("Routes").Where(r => Same(r["RouteStoreID"], a["SPAccountNodeID"]) || Same(r["DropStoreID"], a["SPAccountNodeID"])).Select(r => new JsonObject { ["InstanceID"] = S(r["RouteID"]), ["RouteName"] = S(r["RouteName"]) }));
			case "SPOTTracLookupInvoice":
				return invoice == null ? new JsonObject { ["Found"] = false } : new JsonObject
				{
					["Found"] = true, ["InstanceID"] = S(invoice["InvoiceID"]), ["SPAccountNodeID"] = S(invoice["SPAccountNodeID"]), ["InvoiceKey"] = S(invoice["InvoiceKey"]),
					["ProductionStatusName"] = S(invoice["ProductionStatusName"]), ["InternalStatusID"] = D(invoice["CurrentStatusID"]), ["ClientAccountID"] = S(customer["CustomerID"]),
					["ClientAccountName"] = S(customer["Name"]), ["ClientAccountPhone"] = Phone(customer), ["Price"] = D(invoice["Price"]), ["Balance"] = D(invoice["Balance"]), ["Voided"] = B(invoice["Voided"])
				};
			case "SPOTTracLookupInvoiceHistory":
				if (invoice == null) throw new Fail("Invoice not found");
				return new JsonObject
				{
					["SPAccountNodeID"] = S(invoice["SPAccountNodeID"]), ["InvoiceID"] = S(invoice["InvoiceID"]), ["InvoiceKey"] = S(invoice["InvoiceKey"]),
					["CurrentStatusID"] = D(invoice["CurrentStatusID"]), ["Items"] = invoice["History"]?.DeepClone() ?? new JsonArray()
				};
			case "SPOTTracUpdateProductionStatus":
				if (invoice == null) return new JsonObject { ["Success"] = false, ["Message"] = "Invoice not found", ["PriceLaterItems"] = new JsonArray() };
				var status = (int)D(a["InternalStatusID"]);
				invoice["CurrentStatusID"] = status;
				invoice["ProductionStatusName"] = S(a["ProductionStatusName"]);
				invoice["RackLocation"] = S(a["RackLocation"]) ?? S(a["AutoLocation"]);
				invoice[status == 129 ? "ReadyDateTime" : status >= 130 ? "SoldDateTime" : "InProcessDateTime"] = DateTime.Now.ToString("s");
				if (S(a["RouteID"]) != null) invoice["RouteID"] = S(a["RouteID"]);
				History(invoice, user, status, S(a["ProductionStatusID"]), S(a["ProductionStatusName"]));
				return new JsonObject
				{
					["InstanceNumber"] = ++_instanceNumber, ["Success"] = true, ["Message"] = $"{S(invoice["InvoiceKey"])}: {S(a["ProductionStatusName"])}",
					["PriceLaterItems"] = Arr(invoice["Items"].AsArray().Where(x => B(x["PriceLater"])).Select(x => new JsonObject
						{ ["ItemInstanceID"] = S(x["ID"]), ["DepartmentName"] = S(x["Department"]), ["CategoryName"] = S(x["Category"]), ["ItemName"] = S(x["Description"]), ["Price"] = D(x["Price"]) }))
				};
			case "SPOTTracInsertPriceLaterScan":
				var pi = Objs("Invoices").FirstOrDefault(i => i["Items"].AsArray().Any(x => Same(x["ID"], a["InvoiceItemID"]))) ?? throw new Fail("Item not found");
				var item = pi["Items"].AsArray().First(x => Same(x["ID"], a["InvoiceItemID"]));
				var delta = D(a["Price"]) - D(item["Price"]);
				item["Price"] = D(a["Price"]).ToString("0.00", Inv);
				item["PriceLater"] = false;
				foreach (var k in new[] { "Price", "Balance" }) pi[k] = (D(pi[k]) + delta).ToString("0.00", Inv);
				return Ok;
			case "SPOTTracInsertInventoryScan":
				if (invoice == null) throw new Fail("Invoice not found");
				invoice["RackLocation"] = S(a["Location"]);
				History(invoice, user, (int)D(invoice["CurrentStatusID"]), null, "Inventory");
				return Ok;
			case "SPOTTracGetOtherInvoices":
				if (invoice == null) throw new Fail("Invoice not found");
				return Arr(Invoices(customer).Where(i => i != invoice && D(i["CurrentStatusID"]) < 130 && i["RackLocation"] != null && (a["SPAccountNodeID"] == null || Same(i["SPAccountNodeID"], a["SPAccountNodeID"])))
					.Select(i => new JsonObject { ["InvoiceKey"] = S(i["InvoiceKey"]), ["RackLocation"] = S(i["RackLocation"]) }));
			case "SPOTTracLookupCustomerByLexicalKey":
				var kc = Find("Customers", "CustomerKey", S(a["LexicalKey"]));
				return kc == null ? new JsonObject { ["Found"] = false } : new JsonObject
					{ ["Found"] = true, ["InstanceID"] = S(kc["CustomerID"]), ["SPAccountNodeID"] = S(kc["AccountNodeID"]), ["Name"] = S(kc["Name"]), ["Phone"] = Phone(kc) };
			case "SPOTTracGetHSLInfo":
				var hi = Objs("Invoices").OrderByDescending(i => Date(i["DropoffDateTime"])).FirstOrDefault(i => i["Items"].AsArray().Any(x => Same(x["HSL"], a["HSL"]))) ?? throw new Fail("Item not found");
				var hx = hi["Items"].AsArray().First(x => Same(x["HSL"], a["HSL"]));
				var hc = Find("Customers", "CustomerID", S(hi["CustomerID"]));
				return new JsonObject
				{
					["ClientAccountID"] = S(hc["CustomerID"]), ["InstanceID"] = S(hx["ID"]), ["ClientAccountName"] = S(hc["Name"]), ["HSLKey"] = S(hx["HSL"]), ["PriceTableName"] = S(hc["PriceTable"]),
					["DepartmentGroupName"] = S(hi["DepartmentGroupName"]), ["DepartmentName"] = S(hx["Department"]), ["CategoryName"] = S(hx["Category"]), ["ItemName"] = S(hx["Description"]),
					["LastInvoiceKey"] = S(hi["InvoiceKey"]), ["LastInvoiceID"] = S(hi["InvoiceID"]), ["LastInvoiceStatus"] = S(hi["ProductionStatusName"]), ["LastInvoiceInternalStatus"] = D(hi["CurrentStatusID"]),
					["LastInvoiceVoided"] = B(hi["Voided"]), ["LastInvoicePromisedDate"] = S(hi["PromisedDate"]), ["LastInvoiceSoldDate"] = S(hi["SoldDateTime"]), ["IsTemporary"] = false,
					["Detail"] = new JsonObject { ["Images"] = Strs(Objs("HSLImages").Where(x => Same(x["ItemTrackingID"], hx["ID"])).Select(x => S(x["InstanceID"]))) }
				};
			case "SPOTTracSaveHSLImage":
				if (!Objs("Invoices").Any(i => i["Items"].AsArray().Any(x => Same(x["ID"], a["ItemTrackingID"])))) throw new Fail("Item not found");
				try { Convert.FromBase64String(S(a["ImageBase64"]) ?? ""); } catch (FormatException) { throw new Fail("Image is not valid base64"); }
				a["InstanceID"] = Guid.NewGuid().ToString();
				Replace("HSLImages", null, a);
				return new JsonObject { ["InstanceID"] = S(a["InstanceID"]) };
			case "SPOTTracAssignBag":
				if (customer == null) throw new Fail("Customer not found");
				var bag = Find("Bags", "BagLexicalKey", S(a["BagLexicalKey"]));
				if (bag != null && !Same(bag["CustomerID"], customer["CustomerID"])) throw new Fail("Bag is assigned to another customer");
				if (bag == null) Replace("Bags", null, bag = new JsonObject { ["ID"] = Guid.NewGuid().ToString(), ["BagLexicalKey"] = S(a["BagLexicalKey"]), ["CustomerID"] = S(customer["CustomerID"]) });
				bag["AssignedBy"] = S(a["SPUserID"]);
				return new JsonObject { ["ClientAccountBagAssignmentID"] = S(bag["ID"]), ["Details"] = $"Bag {S(bag["BagLexicalKey"])} assigned to {S(customer["Name"])}" };
		}
		throw new Fail("Unknown request type " + type);
	}

	static void History(JsonObject invoice, JsonObject user, int status, string stepId, string stepName) =>
		(invoice["History"] ??= new JsonArray()).AsArray().Add(new JsonObject
		{
			["EntryDateTime"] = DateTime.Now.ToString("s"), ["InternalStatusID"] = status, ["ProductionStatusID"] = stepId ?? Guid.Empty.ToString(), ["ProductionStatusName"] = stepName,
			["RackLocation"] = S(invoice["RackLocation"]), ["UserInitials"] = S(user["Initials"]), ["WorkstationName"] = "Connect Mobile"
		});

	// Clearent: a card number that passes the Luhn check and an expiry date (MMYY) not past give a token; bad input gives payload.error.
	string Clearent(HttpListenerRequest req, string body, out int status)
	{
		JsonObject a = null;
		try { a = JsonNode.Parse(body).AsObject(); } catch (Exception) { }
		var card = Digits(S(a?["card"]));
		var exp = S(a?["exp-date"]) ?? "";
		var error = req.Headers["api-key"] != S(Data["Clearent"]["ApiKey"]) || req.Headers["public-key"] != S(Data["Clearent"]["PublicKey"]) ? "Invalid API key."
			: !Luhn(card) ? "Card number is invalid."
			: !Regex.IsMatch(exp, @"^(0[1-9]|1[0-2])\d\d$") ? "Expiration date is invalid."
			: new DateTime(2000 + int.Parse(exp.Substring(2), Inv), int.Parse(exp.Substring(0, 2), Inv), 1).AddMonths(1) <= DateTime.Today ? "Card is expired." : null;
		status = error == null ? 200 : error.StartsWith("Invalid API") ? 401 : 400;
		var payload = new JsonObject { ["payloadType"] = error == null ? "tokenResponse" : "error" };
		if (error != null) payload["error"] = new JsonObject { ["error-message"] = error, ["result-code"] = status.ToString(Inv) };
		else Replace("Tokens", null, (JsonObject)(payload["tokenResponse"] = new JsonObject
		{
			["token-id"] = "1" + string.Concat(Enumerable.Range(0, 15).Select(_ => _random.Next(10))), ["status"] = "Active",
			["card-type"] = CardType(card), ["last-four-digits"] = card.Substring(card.Length - 4), ["exp-date"] = exp
		}).DeepClone());
		return new JsonObject { ["code"] = status.ToString(Inv), ["status"] = error == null ? "success" : "fail", ["exchange-id"] = Guid.NewGuid().ToString(), ["payload"] = payload }.ToJsonString();
	}

	static bool Luhn(string number)
	{
		if (number.Length < 12 || number.Length > 19 || !number.All(char.IsDigit)) return false;
		int sum = 0;
		for (int i = 0; i < number.Length; i++)
		{
			int d = number[number.Length - 1 - i] - '0';
			if (i % 2 == 1 && (d *= 2) > 9) d -= 9;
			sum += d;
		}
		return sum % 10 == 0;
	}

	static string CardType(string n) =>
		n.StartsWith("4") ? "Visa" : Regex.IsMatch(n, "^(5[1-5]|2[2-7])") ? "MasterCard" : Regex.IsMatch(n, "^3[47]") ? "American Express" : Regex.IsMatch(n, "^(6011|65)") ? "Discover" : "Other";

	// Helpers
	static JsonObject Ok => new JsonObject();
	IEnumerable<JsonObject> Objs(string name) => (Data[name] ??= new JsonArray()).AsArray().OfType<JsonObject>();
	JsonObject Find(string name, string key, string value) => value == null ? null : Objs(name).FirstOrDefault(x => string.Equals(S(x[key]), value, StringComparison.OrdinalIgnoreCase));
	JsonObject ByPhone(string phone) => Objs("Customers").FirstOrDefault(x => x["Phones"]?.AsArray().Any(p => Digits(S(p["Number"])) == Digits(phone)) == true);
	string StoreName(JsonNode storeId) => S(Find("Stores", "StoreID", S(storeId))?["StoreName"]);
	static string Phone(JsonObject c) => S(c?["Phones"]?.AsArray().FirstOrDefault()?["Number"]);

	void Replace(string name, JsonObject old, JsonObject item)
	{
		var list = (Data[name] ??= new JsonArray()).AsArray();
		if (old != null) list.Remove(old);
		if (item != null) list.Add(item);
	}

	JsonObject Record(string name, JsonObject item, string customerId)
	{
		item["CustomerID"] = customerId;
		Replace(name, null, item);
		return Ok;
	}

	void Send(string to, string text)
	{
		Outbox.Add($"To {to}: {text}");
		Console.WriteLine($"Outbox: to {to}: {text}");
	}

	// A copy without the server's own fields (passwords, tokens, PINs) and the named ones.
	static JsonObject Public(JsonObject x, params string[] drop)
	{
		var o = (JsonObject)x.DeepClone();
		foreach (var k in o.Select(p => p.Key).Where(k => k == "Password" || k == "AuthTokens" || k == "PIN" || drop.Contains(k)).ToList()) o.Remove(k);
		return o;
	}

	// A gift card as the API gives it: its number as the account, its barcode drawn from the number.
	static JsonObject GiftCard(JsonObject g)
	{
		var o = Public(g, "CustomerID");
		o["AccountInfo"] = S(g["GiftCardBarcode"]);
		o["GiftCardBarcode"] = Barcode(S(g["GiftCardBarcode"]));
		return o;
	}

	static JsonArray Arr(IEnumerable<JsonObject> items) => new JsonArray(items.Cast<JsonNode>().ToArray());
	static JsonArray Strs(IEnumerable<string> items) => new JsonArray(items.Select(x => (JsonNode)x).ToArray());
	static string S(JsonNode n) => n == null ? null : n is JsonValue v && v.TryGetValue(out string s) ? s : n.ToJsonString();
	static bool B(JsonNode n) => n is JsonValue v && v.TryGetValue(out bool b) && b;
	static decimal D(JsonNode n) => n is JsonValue v && v.TryGetValue(out decimal d) ? d : decimal.TryParse(S(n), NumberStyles.Any, Inv, out d) ? d : 0;
	static DateTime Date(JsonNode n) => DateTime.TryParse(S(n), Inv, DateTimeStyles.None, out var d) ? d : DateTime.MinValue;
	static bool Same(JsonNode a, JsonNode b) => S(a) != null && string.Equals(S(a), S(b), StringComparison.OrdinalIgnoreCase);
	static bool Contains(string text, string part) => !string.IsNullOrEmpty(part) && (text ?? "").IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0;
	static string Digits(string s) => new string((s ?? "").Where(char.IsDigit).ToArray());
	static string Money(decimal d) => d.ToString("0.00", Inv);

	// The text as a Code 39 barcode (narrow module one pixel, wide three), a grey PNG 40 pixels high, as a data URI. A character's
	// 5 bars and 4 spaces have 3 wide ones: the bar pair by its place in the set modulo 10, the space by its tens.
	static string Barcode(string text)
	{
		const string set = "1234567890ABCDEFGHIJKLMNOPQRSTUVWXYZ-. *";
		int[][] wideBars = { new[] { 0, 8 }, new[] { 2, 8 }, new[] { 0, 2 }, new[] { 4, 8 }, new[] { 0, 4 }, new[] { 2, 4 }, new[] { 6, 8 }, new[] { 0, 6 }, new[] { 2, 6 }, new[] { 4, 6 } };
		var row = new List<byte> { 0 };
		row.AddRange(Enumerable.Repeat((byte)255, 10));
		foreach (var n in ("*" + (text ?? "").ToUpperInvariant() + "*").Select(ch => set.IndexOf(ch)).Where(n => n >= 0))
			for (int e = 0; e < 10; e++)
				row.AddRange(Enumerable.Repeat((byte)(e % 2 == 0 && e < 9 ? 0 : 255), wideBars[n % 10].Contains(e) || e == new[] { 3, 5, 7, 1 }[n / 10] ? 3 : 1));
		row.AddRange(Enumerable.Repeat((byte)255, 9));
		var header = new byte[13];
		BinaryPrimitives.WriteInt32BigEndian(header, row.Count - 1);
		BinaryPrimitives.WriteInt32BigEndian(header.AsSpan(4), 40);
		header[8] = 8;
		var pixels = new MemoryStream();
		using (var z = new ZLibStream(pixels, CompressionLevel.Fastest)) for (int y = 0; y < 40; y++) z.Write(row.ToArray());
		var png = new MemoryStream();
		png.Write(new byte[] { 137, 80, 78, 71, 13, 10, 26, 10 });
		Chunk(png, "IHDR", header);
		Chunk(png, "IDAT", pixels.ToArray());
		Chunk(png, "IEND", new byte[0]);
		return "data:image/png;base64," + Convert.ToBase64String(png.ToArray());
	}

	static void Chunk(Stream png, string type, byte[] data)
	{
		var b = new byte[data.Length + 12];
		BinaryPrimitives.WriteInt32BigEndian(b, data.Length);
		Encoding.ASCII.GetBytes(type, 0, 4, b, 4);
		data.CopyTo(b, 8);
		uint crc = ~0u;
		for (int i = 4; i < b.Length - 4; i++)
		{
			crc ^= b[i];
			for (int k = 0; k < 8; k++) crc = (crc >> 1) ^ (0xEDB88320u & (0u - (crc & 1)));
		}
		BinaryPrimitives.WriteUInt32BigEndian(b.AsSpan(b.Length - 4), ~crc);
		png.Write(b);
	}
}
