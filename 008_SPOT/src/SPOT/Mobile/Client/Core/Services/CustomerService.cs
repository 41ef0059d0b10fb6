/*
 * Gives the app's screens one place for customer-account work: sign-in and sign-out, password
 * reset, profile, payment and sign-up calls, route lookups and push registration. One-shot
 * operations call SPOTAPIClient directly and return the result or pass it to a handler. Reads that
 * can come from cache go through CachedSPOTAPIManager, which may call back more than once, each
 * time tagged with a CallbackType; each method keeps those callbacks in a list and calls its
 * handler once per callback. The local DB session record holds the customer ID, name, email and
 * store ID. Several methods read that record, and profile reads and saves keep it in step with the
 * server.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using AutoMapper;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Data;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using SPOT.Mobile.Client.Core.Managers;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using SPOT.Mobile.Client.Core.UI.Password.Models;
using SPOT.Mobile.Client.Core.UI.Pricing.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Core.Services
{
	public class CustomerService
	{
		/// <summary>
		/// Cached reads: results come back through callbacks, not return values, and ClearCache
		/// empties the cache on each login.
		/// </summary>
		private readonly CachedSPOTAPIManager _cachedApi;
		/// <summary>
		/// Direct API client for calls that are not cached; it also holds the session and
		/// credentials that Logout clears.
		/// </summary>
		private readonly SPOTAPIClient _client;
		/// <summary>
		/// Local database holding the session record, the local-storage record, the cached customer
		/// key-value entry and the cached coupon lists.
		/// </summary>
		private readonly DB _db;
		private readonly VELRENIAApp _velreniaApp;

		public CustomerService(CachedSPOTAPIManager cachedApi, SPOTAPIClient client, DB db, VELRENIAApp app)
		{
			_cachedApi = cachedApi;
			_client = client;
			_velreniaApp = app;
			_db = db;
		}

		/// <summary>
		/// The cache is cleared before the session request, so reads after a new login cannot be
		/// served data cached under an earlier login.
		/// </summary>
		public async Task<SPOTAPISessionModel> Login(string login, string password)
		{
			_cachedApi.ClearCache();
			var response = await _client.GetSession(login, password, _client.OSDescription);

			return response;
		}

		/// <summary>
		/// Same as Login but with a token from an external provider; the cache is cleared first for
		/// the same reason.
		/// </summary>
		public async Task<SPOTAPISessionModel> LoginViaExternalAuth(string authProvider, string authToken)
		{
			_cachedApi.ClearCache();
			var response = await _client.GetSessionViaExternalAuth(authProvider, authToken, _client.OSDescription);

			return response;
		}

		/// <summary>
		/// Runs in a fixed order: local storage first, then the server logout, then the client's
		/// in-memory session is cleared.
		/// </summary>
		public async Task Logout(Guid applicationId)
		{
			var ss = _velreniaApp.Services.Storage;
			var ls = ss.GetLocalStorage();

			// Saved credentials survive logout only when RememberMe is set; otherwise they are
			// wiped and storage is saved.
			if (ls.HasCredentials() && !ls.RememberMe)
			{
				ls.ResetCredentials();
				ss.SaveLocalStorage(ls);
			}

			// An auth token is always wiped if present, whatever RememberMe says, so the next
			// start cannot resume the session silently.
			if (ls.HasAuthToken())
			{
				ls.ResetAuthToken();
				ss.SaveLocalStorage(ls);
			}

			await _client.Logout();
			_client.ClearSessionAndCredentials();
		}

		public async Task RetrieveServicePlanCustomers(ServicePlanCustomerIDParams args,
			Action<List<ServicePlanStopMultiCustomer>> handler)
		{
			var response = await _client.RetrieveServicePlanCustomers(args);
			handler?.Invoke(response);
		}

		public async Task<Guid> SaveServicePlanCustomer(ServicePlanStopMultiCustomer args)
		{
			var response = await _client.SaveServicePlanCustomer(args);
			return response;
		}

		/// <summary>
		/// Platform is "iOS" when the client's user agent contains "iOS" in any letter case, and
		/// "Android" for any other agent. A user agent containing "ios" still counts as iOS.
		/// </summary>
		private async Task SetPushTokenInternal(Guid customerId, Guid applicationId, string pushToken, bool enabled)
		{
			await _client.SetPushToken(new SetPushTokenArgs
			{
				CustomerID = customerId,
				PushToken = pushToken,
				ApplicationID = applicationId,
				Platform = _client.UserAgent.IndexOf("iOS", StringComparison.OrdinalIgnoreCase) != -1
					? "iOS"
					: "Android",
				Enabled = enabled
			});

		}

		/// <summary>
		/// Does nothing when there is no session, so no push token is sent before login. The token
		/// is saved locally before the server call, so it stays stored even if that call throws.
		/// </summary>
		public async Task SetPushToken(string pushToken, Guid applicationId)
		{
			SessionStorage session = _db.SessionStorage.GetSessionOrNull();
			if (session == null)
				return;
			session.PushToken = pushToken;
			_db.SessionStorage.Save(session);
			// Guid.Parse throws FormatException if the stored CustomerID is not a valid GUID
			// string.
			await SetPushTokenInternal(Guid.Parse(session.CustomerID), applicationId, pushToken, true);
		}

		public async Task GenerateMobileLoginCode(GenerateMobileLoginCodeParams args,
			Action<GenerateMobileLoginCodeReturnObject> handler)
		{
			var response = await _client.GenerateMobileLoginCode(args);

			handler?.Invoke(response);
		}

		public async Task ValidateMobileLoginCode(ValidateMobileLoginCodeParams args,
			Action<ValidateMobileLoginCodeReturnObject> handler)
		{
			var response = await _client.ValidateMobileLoginCode(args);

			handler?.Invoke(response);
		}

		public async Task ResetWithMobileLoginCode(ResetWithMobileLoginCodeParams args,
			Action<ResetWithMobileLoginCodeReturnObject> handler)
		{
			var response = await _client.ResetWithMobileLoginCode(args);

			handler?.Invoke(response);
		}

		/// <summary>
		/// Always asks the server to send the reminder email. A reply with SendEmail false means
		/// the server did not do so, and this is raised as a SPOTAPIException, not returned.
		/// </summary>
		public async Task<PasswordReminderReturnObject> RememberPasswordRequest(RememberPasswordModel args)
		{
			var response = await _client.RememberPasswordRequest(new PasswordReminderArgs
			{
				EmailAddress = args.EmailAddress,
				IPAddress = args.IPAddress,
				ResetFinishURL = args.ResetFinishURL,
                SendEmail = true
			});

			if (!response.SendEmail)
			{
				throw new SPOTAPIException("This operation is not supported by current API version");
			}

			return response;
		}

		/// <summary>
		/// Returns true whenever the server call completes; any failure reaches the caller as the
		/// exception from the client, never as false.
		/// </summary>
		public async Task<bool> ChangePasswordRequest(ChangePasswordModel args)
		{
			await _client.RememberPasswordFinish(new FinishPasswordReminderArgs
			{
				RememberKey = args.Guid,
				NewPassword = args.Password
			});

			return true;
		}

		/// <summary>
		/// Delegates to the cached manager, so the answer may be based on cached state, not a fresh
		/// server check.
		/// </summary>
		public async Task<bool> IsAuthenticated()
		{
			return await _cachedApi.IsAuthenticated();
		}

        /// <summary>
        /// Null when no session exists; callers such as SignUp use that to tell whether someone is
        /// logged in.
        /// </summary>
        public string GetCustomerID()
        {
			return _db.SessionStorage.GetSessionOrNull()?.CustomerID;
        }

		public string GetCustomerName()
		{
			return _db.SessionStorage.GetSessionOrNull()?.CustomerName;
		}

		/// <summary>
		/// Guid.Empty stands for both "no session" and "stored value is not a GUID"; callers cannot
		/// tell the two apart.
		/// </summary>
		public Guid GetCustomerStoreID()
			{
			if (Guid.TryParse(_db.SessionStorage.GetSessionOrNull()?.CustomerStoreID, out Guid result))
			{
				return result;
			}

			return Guid.Empty;
			}

		/// <summary>
		/// Reads the customer snapshot cached under RecordKeys.CachedGetCustomer. Returns an empty
		/// string, never null, when no entry exists, the entry is null or PriceTable is null.
		/// </summary>
		public string GetCustomerPriceTable()
			{
			var cachedCustomer = _db.KeyValuePairs.Get<CachedGetCustomer>(RecordKeys.CachedGetCustomer);
			if (cachedCustomer.HasValue)
				return cachedCustomer.Value?.PriceTable ?? string.Empty;

			return string.Empty;
			}

		/// <summary>
		/// Same lookup as GetCustomerPriceTable, returning PriceLevel or an empty string.
		/// </summary>
		public string GetCustomerPriceLevel()
			{
			var cachedCustomer = _db.KeyValuePairs.Get<CachedGetCustomer>(RecordKeys.CachedGetCustomer);
			if (cachedCustomer.HasValue)
				return cachedCustomer.Value?.PriceLevel ?? string.Empty;

			return string.Empty;
			}

		/// <summary>
		/// Same lookup, returning CustomerKey or an empty string.
		/// </summary>
		public string GetCustomerLexicalKey()
			{
			var cachedCustomer = _db.KeyValuePairs.Get<CachedGetCustomer>(RecordKeys.CachedGetCustomer);
			if (cachedCustomer.HasValue)
				return cachedCustomer.Value?.CustomerKey ?? string.Empty;

			return string.Empty;
			}

		/// <summary>
		/// Expects names stored as "Last, First". Everything after the first ", " is returned, so
		/// "Last, First Middle" gives "First Middle". A name with no ", " is returned whole, and a
		/// missing name gives an empty string.
		/// </summary>
		public string GetCustomerFirstName()
			{
			string fullName = GetCustomerName() ?? string.Empty;

			if (!fullName.Contains(", "))
				return fullName;

			return fullName.Substring(fullName.IndexOf(", ", StringComparison.Ordinal) + 2);
			}

		/// <summary>
		/// EntryMode "Location" sets which field of the args the server reads. A null location is
		/// replaced with an empty GeoLocation, so the request is still sent.
		/// </summary>
		public async Task<Guid?> GetRouteID(GeoLocation location)
			{
			var routeId = await _client.GetRecommendedRouteId(new GetRecommendedRouteArgs
			{
				EntryMode = "Location",
				Location = location ?? new GeoLocation()
			});

			return routeId;
			}

		/// <summary>
		/// Address counterpart of the overload above: EntryMode is "Address", and a null address
		/// becomes an empty Address.
		/// </summary>
		public async Task<Guid?> GetRouteID(Address address)
			{
			var routeId = await _client.GetRecommendedRouteId(new GetRecommendedRouteArgs
			{
				EntryMode = "Address",
				Address = address ?? new Address()
			});

			return routeId;
			}

		/// <summary>
		/// Same request shape as GetRouteID(GeoLocation), but fetches the full route info instead
		/// of only its ID.
		/// </summary>
		public async Task<RouteInfo> GetRouteInfo(GeoLocation location)
			{
			var routeInfo = await _client.GetRecommendedRouteInfo(new GetRecommendedRouteArgs
			{
				EntryMode = "Location",
				Location = location ?? new GeoLocation()
			});

			return routeInfo;
			}

		/// <summary>
		/// Address form of GetRouteInfo, with the same empty-address substitution.
		/// </summary>
		public async Task<RouteInfo> GetRouteInfo(Address address)
			{
			var routeInfo = await _client.GetRecommendedRouteInfo(new GetRecommendedRouteArgs
			{
				EntryMode = "Address",
				Address = address ?? new Address()
			});

			return routeInfo;
			}

		/// <summary>
		/// Fetches customer and preferences at once. The handler runs only when both have arrived
		/// with the same CallbackType, so a cached customer is never combined with fresh
		/// preferences or the reverse. With CachedAndActualData the handler can run once for the
		/// cached pair and again for the fresh pair.
		/// </summary>
		public async Task GetProfile(Action<ProfileModel, List<PreferenceModel>> completionHandler, CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
			{
			var getCustomerResponses = new List<CachedResult<GetCustomerReturnObject>>();
			var getPreferencesResponses = new List<CachedResult<GetPreferencesListReturnObject>>();

			// Called after every arrival from either source. It does nothing until the other
			// source has a result of the same type, and FirstOrDefault takes the earliest result
			// of that type.
			Action<CallbackType> process = t =>
				{
				var getCustomerResponse = getCustomerResponses.FirstOrDefault(x => x.CallbackType == t);
				var getPreferencesResponse = getPreferencesResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getCustomerResponse != null && getPreferencesResponse != null)
					{
					Profile_ProcessWithData(getCustomerResponse.Result, getPreferencesResponse.Result, completionHandler);
					return;
					}
		
				};

			// Both requests run concurrently, and their callbacks append to shared lists, so the
			// join above can see arrivals in either order.
			await Task.WhenAll(
				_cachedApi.GetCustomer(false, result =>
				{
					getCustomerResponses.Add(result);
					process(result.CallbackType);
				}, cachePolicy),
				_cachedApi.GetPreferences(result =>
				{
					getPreferencesResponses.Add(result);
					process(result.CallbackType);
				}, cachePolicy));
			}

		/// <summary>
		/// Each callback is stored and then looked up by its own CallbackType, so the handler runs
		/// once per callback, with the earliest result of that type.
		/// </summary>
		public async Task GetNotifications(Action<GetNotificationsListReturnObject> handler, CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
		{
			var responses = new List<CachedResult<GetNotificationsListReturnObject>>();
			
			Action<CallbackType> process = t =>
			{
				var response = responses.FirstOrDefault(x => x.CallbackType == t);
				if (response != null)
				{
					handler?.Invoke(response.Result);
				}
			};

			await _cachedApi.GetNotifications(result =>
			{
				responses.Add(result);
				process(result.CallbackType);
			}, cachePolicy);
		}

		/// <summary>
		/// Same callback handling as GetNotifications, for the V2 reply type.
		/// </summary>
		public async Task GetNotificationsV2(
			 Action<GetNotificationsV2ReturnObject> handler,
			 CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
		{
			var responses = new List<CachedResult<GetNotificationsV2ReturnObject>>();

			Action<CallbackType> process = t =>
			{
				var response = responses.FirstOrDefault(x => x.CallbackType == t);
				if (response != null)
				{
					handler?.Invoke(response.Result);
				}
			};

			await _cachedApi.GetNotificationsV2(result =>
			{
				responses.Add(result);
				process(result.CallbackType);
			}, cachePolicy);
		}

		/// <summary>
		/// The handler is optional; with none, the call still runs the cached read, which can
		/// refresh the cache.
		/// </summary>
		public async Task GetSettings(Action<GetSettingsReturnObject> handler = null, CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
			{
			var getSettingsResponses = new List<CachedResult<GetSettingsReturnObject>>();

			Action<CallbackType> process = t =>
				{
				var getSettingsResponse = getSettingsResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getSettingsResponse != null)
					{
					handler?.Invoke(getSettingsResponse.Result);
					}
				};

			await _cachedApi.GetSettings(result =>
				{
				getSettingsResponses.Add(result);
				process(result.CallbackType);
				}, cachePolicy);
			}

		/// <summary>
		/// Defaults to OnlyActualData, unlike the other reads here, so card settings come from the
		/// server unless the caller asks otherwise.
		/// </summary>
		public async Task GetCreditCardSettings(Action<GetCreditCardSettingsReturnObject> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
			{
			var responses = new List<CachedResult<GetCreditCardSettingsReturnObject>>();

			Action<CallbackType> process = t =>
				{
				var response = responses.FirstOrDefault(x => x.CallbackType == t);

				if (response != null)
					{
					handler?.Invoke(response.Result);
					}

				};

			// Task.WhenAll wraps a single task here, so it behaves the same as awaiting that task
			// directly.
			await Task.WhenAll(_cachedApi.GetCreditCardSettings(result =>
			{
				responses.Add(result);

				process(result.CallbackType);
			}, cachePolicy));
			}

		/// <summary>
		/// Each result is mapped to StateModel through AutoMapper's static Mapper before the
		/// handler sees it, so the mapping setup must be done before this runs.
		/// </summary>
		public async Task GetStates(Action<List<StateModel>> handler, CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
		{
			var getStatesResponses = new List<CachedResult<GetStatesListReturnObject>>();

			Action<CallbackType> process = t =>
				{
					var getStatesResponse = getStatesResponses.FirstOrDefault(x => x.CallbackType == t);

					if (getStatesResponse != null)
					{
						var states = Mapper.Map<List<StateModel>>(getStatesResponse.Result);
						handler?.Invoke(states);
					}
				};
			
			await _cachedApi.GetStates(
				result =>
				{
					getStatesResponses.Add(result);
					process(result.CallbackType);
				}, cachePolicy);
		}

		/// <summary>
		/// The policy is fixed to CachedAndActualData, so the handler may get a cached list first
		/// and a fresh one later.
		/// </summary>
		public async Task GetStores(Action<GetStoreListReturnObject> handler)
		{
			var getStoresResponses = new List<CachedResult<GetStoreListReturnObject>>();

			Action<CallbackType> process = t =>
			{
				var getStoresResponse = getStoresResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getStoresResponse != null)
				{
					handler?.Invoke(getStoresResponse.Result);
				}
			};

			await _cachedApi.GetStores(
				result =>
				{
					getStoresResponses.Add(result);
					process(result.CallbackType);
				}, CachePolicy.CachedAndActualData);
		}

		/// <summary>
		/// The policy is fixed to OnlyActualData, so cached route visits are never delivered.
		/// </summary>
		public async Task GetProspectiveRouteVisits(Action<GetProspectiveRouteVisitsReturnObject> handler)
		{
			var getProspectiveResponses = new List<CachedResult<GetProspectiveRouteVisitsReturnObject>>();
			
			Action<CallbackType> process = t =>
			{
				var getProspectiveResponse = getProspectiveResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getProspectiveResponse != null)
				{
					handler?.Invoke(getProspectiveResponse.Result);
				}
			};

			await _cachedApi.GetProspectiveRouteVisits(
				result =>
				{
					getProspectiveResponses.Add(result);
					process(result.CallbackType);
				}, CachePolicy.OnlyActualData);
		}

		/// <summary>
		/// Passes false as the first argument to the cached customer read; GetCustomerWithBarcode
		/// is the same method with true.
		/// </summary>
		public async Task GetCustomer(Action<GetCustomerReturnObject> handler, CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
			{
			var getCustomerResponses = new List<CachedResult<GetCustomerReturnObject>>();

			Action<CallbackType> process = t =>
				{
				var getCustomerResponse = getCustomerResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getCustomerResponse != null)
					{
					handler?.Invoke(getCustomerResponse.Result);
					}
				};

			await _cachedApi.GetCustomer(false,
				result =>
				{
					getCustomerResponses.Add(result);
					process(result.CallbackType);
				}, cachePolicy);
			}

		/// <summary>
		/// Identical to GetCustomer except for passing true as the first argument.
		/// </summary>
		public async Task GetCustomerWithBarcode(Action<GetCustomerReturnObject> handler, CachePolicy cachePolicy = CachePolicy.CachedAndActualData)
			{
			var getCustomerResponses = new List<CachedResult<GetCustomerReturnObject>>();

			Action<CallbackType> process = t =>
				{
				var getCustomerResponse = getCustomerResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getCustomerResponse != null)
					{
					handler?.Invoke(getCustomerResponse.Result);
					}
				};

			await _cachedApi.GetCustomer(true,
				result =>
				{
					getCustomerResponses.Add(result);
					process(result.CallbackType);
				}, cachePolicy);
			}

		/// <summary>
		/// Each delivered result is mapped to GiftCardModel before the handler runs, so the handler
		/// can get the cached list and then the fresh one.
		/// </summary>
		public async Task GetGiftCards(Action<List<GiftCardModel>> completionHandler)
		{
			var getGiftCardResponses = new List<CachedResult<RetrieveGiftCardsReturnObject>>();

			Action<CallbackType> process = t =>
			{
				var getGiftCardResponse = getGiftCardResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getGiftCardResponse != null)
				{
					var giftCards = Mapper.Map<List<GiftCardModel>>(getGiftCardResponse.Result);
					completionHandler?.Invoke(giftCards);
				}
			};

			await _cachedApi.GetGiftCards(result =>
			{
				getGiftCardResponses.Add(result);
				process(result.CallbackType);
			}, CachePolicy.CachedAndActualData);
		}

		/// <summary>
		/// Each result is mapped to PricingDepartmentModel, under the fixed CachedAndActualData
		/// policy.
		/// </summary>
		public async Task GetPriceTable(GetPriceTableArgs args ,Action<List<PricingDepartmentModel>> completionHandler){

			var StoreProductPricesResponses = new List<CachedResult<GetPriceTableReturnObject>>();
			Action<CallbackType> process = t =>
			{
				var getProductCategoryResponse = StoreProductPricesResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getProductCategoryResponse != null)
				{
					var productPriceDepartment = Mapper.Map<List<PricingDepartmentModel>>(getProductCategoryResponse.Result);
					completionHandler?.Invoke(productPriceDepartment);
				}
			};

			await _cachedApi.GetPriceTable(args,
				result =>
				{
					StoreProductPricesResponses.Add(result);
					process(result.CallbackType);
				}, CachePolicy.CachedAndActualData);
		}

		/// <summary>
		/// Redeems the card by number only; the server's reply is mapped to the returned model.
		/// </summary>
		public async Task<GiftCardModel> AddGiftCards(AddGiftCardModel addGiftCard)
		{
			return Mapper.Map<GiftCardModel>(await _client.RedeemGiftCard(addGiftCard.Number));
		}

		/// <summary>
		/// Builds the profile shown on screen from one customer reply and one preferences reply. It
		/// also writes the store ID to the session when the reply's AccountNodeID differs from it.
		/// </summary>
		private void Profile_ProcessWithData(
			GetCustomerReturnObject getCustomerResponse, 
			GetPreferencesListReturnObject getPreferencesResponse, 
			Action<ProfileModel, List<PreferenceModel>> completionHandler)
			{
				int defaultFBGoal = 50;

				// After mapping, gaps are filled so the screens need no null checks: RouteInfo is
				// never null and FBGoal falls back to 50.
				ProfileModel profile = Mapper.Map<ProfileModel>(getCustomerResponse);

				if (profile.RouteInfo == null)
					profile.RouteInfo = new RouteInfoModel();
					
				if (!profile.FBGoal.HasValue)
					profile.FBGoal = defaultFBGoal;

				// Coordinates are copied only when both the address and its geolocation exist;
				// otherwise any mapped values are left unchanged.
				if (profile.PrimaryAddress != null && getCustomerResponse.PrimaryGeoLocation != null)
				{
					profile.PrimaryAddress.Latitude = getCustomerResponse.PrimaryGeoLocation.Latitude;
					profile.PrimaryAddress.Longitude = getCustomerResponse.PrimaryGeoLocation.Longitude;
				}
				if (profile.DeliveryAddress != null && getCustomerResponse.DeliveryGeoLocation != null)
				{
					profile.DeliveryAddress.Latitude = getCustomerResponse.DeliveryGeoLocation.Latitude;
					profile.DeliveryAddress.Longitude = getCustomerResponse.DeliveryGeoLocation.Longitude;
				}
				if (profile.BillingAddress != null && getCustomerResponse.BillingGeoLocation != null)
				{
					profile.BillingAddress.Latitude = getCustomerResponse.BillingGeoLocation.Latitude;
					profile.BillingAddress.Longitude = getCustomerResponse.BillingGeoLocation.Longitude;
				}

				SetPhones(profile);

				// When no card is marked primary, the first one is, so the screen always shows a
				// primary card when any card exists. An empty list stays empty.
				if(profile.CreditCards.All(r => r.SetPrimary == false)) {
					var creditCard = profile.CreditCards.FirstOrDefault();
					if (creditCard != null)
					creditCard.SetPrimary = true;
				}

				var preferences = new List<PreferenceModel>();
				if (getPreferencesResponse != null)
					{
					// Rows are grouped by Name, and each group becomes one preference. OrderBy on
					// IsDefault == false sorts false first, so default values lead. For rows
					// B(default=false) and A(default=true), the values come out as A, B.
					preferences = getPreferencesResponse.GroupBy(r => r.Name).Select(r => new PreferenceModel
					{
						Name = r.First().Name,
						Description = r.First().Description,
						Values = r.OrderBy(p => p.IsDefault == false).Select(p => p.Value).ToList()
					}).ToList();
					}

				// Keeps the session's store ID equal to the profile's AccountNodeID. It saves only
				// when they differ, and an unparsable stored ID counts as Guid.Empty, so it is
				// overwritten.
				var ss = _db.SessionStorage.GetSessionOrNull();
				if (ss != null)
				{
					Guid storeId = Guid.Empty;
					if (Guid.TryParse(ss.CustomerStoreID, out Guid result))
					{
						storeId = result;
					}

					if (storeId != profile.AccountNodeID)
					{
						ss.CustomerStoreID = profile.AccountNodeID.ToString();
						_db.SessionStorage.Save(ss);
					}
				}

				if (completionHandler != null)
					{
					completionHandler(profile, preferences);
					}
			}

		/// <summary>
		/// Rewrites the phone list in place. It iterates over a copy because the loop removes and
		/// adds entries in the live list.
		/// </summary>
		private static void SetPhones(ProfileModel profile)
			{
			var phoneTypeList = ((IEnumerable<PhoneType>)Enum.GetValues(typeof(PhoneType))).ToArray();

			foreach (var phone in profile.Phones.ToArray())
				{
				profile.Phones.Remove(phone);

				// "Work" becomes "Business" before matching, so such phones are kept under that
				// name.
				if (phone.PhoneType.Equals("Work", StringComparison.OrdinalIgnoreCase))
					phone.PhoneType = "Business";

				// A combined type such as "A/B" is split, and each part that matches a PhoneType
				// name in any letter case becomes its own entry with the same number and mask.
				// Parts matching no name are dropped, and a phone with no matching part
				// disappears.
				var phoneTypeItems = phone.PhoneType.Split('/');

				foreach (var phoneTypeItem in phoneTypeItems)
					{
					if (phoneTypeList.Any(i => string.Equals(i.ToString(), phoneTypeItem, StringComparison.OrdinalIgnoreCase)))
						{
						profile.Phones.Add(new PhoneModel
							{
							PhoneType = phoneTypeItem,
							PhoneMask = phone.PhoneMask,
							Number = phone.Number
							});
						}
					}
				}

			// The first phone typed Other is moved to the end of the list; all other entries keep
			// their order.
			var primaryPhone = profile.Phones.FirstOrDefault(p => string.Compare(p.PhoneType, PhoneType.Other.ToString(),
				StringComparison.OrdinalIgnoreCase) == 0);
			if (primaryPhone != null)
				{
				profile.Phones.Remove(primaryPhone);
				profile.Phones.Add(primaryPhone);
				}
			}

		/// <summary>
		/// Copies the store name whose StoreID equals accountNodeId. A null list or no match leaves
		/// StoreName unchanged.
		/// </summary>
		private static void SetStore(GetStoreListReturnObject stores, Guid accountNodeId,	ProfileModel profile)
		{
			var store = stores?.FirstOrDefault(r => r.StoreID == accountNodeId);

			if (store != null)
				profile.StoreName = store.StoreName;
		}

		/// <summary>
		/// The server is updated first, and local records change only after that succeeds, so a
		/// failed save leaves the session and local storage as they were.
		/// </summary>
		public async Task SaveProfile(ProfileModel profile)
		{
			var args = ProfileModel.MapToSaveCustomerArgs(profile);

			await _client.SaveCustomer(args);

			// The screens read the profile from the cache next: it holds the customer as saved.
			await _cachedApi.GetCustomer(false, result => { }, CachePolicy.OnlyActualData);

            var session = _db.SessionStorage.GetSessionOrNull();
            if (session != null)
            {
                var changed = false;

                // The email compare ignores letter case, so a change only in case does not rewrite
                // the session.
                if (string.Compare(args.EmailAddress, session.EmailAddress, true) != 0)
                {
                    session.EmailAddress = args.EmailAddress;
                    changed = true;
                }

                Guid storeId = Guid.Empty;
                if (Guid.TryParse(session.CustomerStoreID, out Guid result))
                {
                    storeId = result;
                }

                // The session store ID is compared with AccountNodeID the same way as in
                // Profile_ProcessWithData; the session is saved once, only if the email or the
                // store changed.
                if (storeId != args.AccountNodeID)
                {
                    session.CustomerStoreID= args.AccountNodeID.ToString();
                    changed = true;
                }

                if (changed)
					{
                    _db.SessionStorage.Save(session);
					}
            }

            // Local-storage record 0 has its saved email kept in step, so the remembered login
            // shows the new address.
            var ls = _db.LocalStorage.GetOrNull(0);
            if (ls != null && string.Compare(args.EmailAddress, ls.EmailAddress, true) != 0)
            {
                ls.EmailAddress = args.EmailAddress;
                _db.LocalStorage.Save(ls);
            }
		}

		/// <summary>
		/// For pickup-and-delivery sign-ups, the route's store and route ID replace the values from
		/// mapping; other service types keep the mapped values.
		/// </summary>
		public async Task SignUp(SignUpModel model)
			{
			var args = model.MapToSaveCustomerArgs();

			if (model.ServiceSelector.CleaningServiceType == CleaningServiceType.PickupAndDelivery) {
			args.AccountNodeID = model.RouteStoreID;
			args.RouteID = model.RouteID;
			}

				// If a customer ID is present, that session is ended on the server and its client
				// credentials are cleared before the new customer is saved.
				if (!string.IsNullOrEmpty(GetCustomerID()))
				{
					await _client.Logout();
					_client.ClearSessionAndCredentials();
				}

				await _client.SaveCustomer(args);
			}

		public async Task SaveSignUpAttempt(SaveSignUpAttemptArgs args, Action<SaveSignUpAttemptReturnObject> handler)
			{
			var response = await _client.SaveSignUpAttempt(args);

			handler?.Invoke(response);
			}

		/// <summary>
		/// Both times use the device's local clock and are formatted with the en-US culture
		/// whatever the device culture is. With expectedInMinutes 15, ExpectedDateTime is now plus
		/// 15 minutes; with null it is sent as null.
		/// </summary>
		public async Task NotifyPickup(Guid storeId, int? expectedInMinutes)
			{
			var culture = new System.Globalization.CultureInfo("en-US");
			var notifyPickupArgs = new NotifyPickupArgs
				{
				StoreID = storeId,
				TimeRequested = DateTime.Now.ToString(culture),
				ExpectedDateTime = expectedInMinutes.HasValue
					? DateTime.Now.AddMinutes(expectedInMinutes.Value).ToString(culture)
					: null
				};

			await _client.NotifyPickup(notifyPickupArgs);
			}

		/// <summary>
		/// Reads cards from the customer reply under CachedAndActualData, so the handler may run
		/// for cached and then fresh data. The first card is marked primary when none is, the same
		/// rule as in the profile.
		/// </summary>
		public async Task GetCreditCards(Action<List<CreditCardModel>> completionHandler)
			{
			var getCustomerResponses = new List<CachedResult<GetCustomerReturnObject>>();

			Action<CallbackType> process = t =>
				{
				var getCustomerResponse = getCustomerResponses.FirstOrDefault(x => x.CallbackType == t);

				if (getCustomerResponse != null)
					{
					var creditCards = Mapper.Map<List<CreditCardModel>>(getCustomerResponse.Result.CreditCards);

					if (creditCards.All(r => r.SetPrimary == false))
						{
						var item = creditCards.FirstOrDefault();
						if (item != null)
							item.SetPrimary = true;
						}


					completionHandler?.Invoke(creditCards);
					}
				};

			await _cachedApi.GetCustomer(false, result =>
				{
				getCustomerResponses.Add(result);
				process(result.CallbackType);
				}, CachePolicy.CachedAndActualData);
			}

		/// <summary>
		/// Requires a session: GetSessionOrNull is dereferenced without a check, so with no session
		/// this throws NullReferenceException before any server call.
		/// </summary>
		public async Task SaveCreditCards(List<CreditCardModel> creditCards)
			{
			SaveCustomerArgs args = ProfileModel.MapToSaveCustomerArgs(_db.SessionStorage.GetSessionOrNull().CustomerID, creditCards);
			await _client.SaveCustomer(args);
			}

		/// <summary>
		/// Returns nothing; the outcome reaches the caller only as completion or as an exception
		/// from the client.
		/// </summary>
		public async Task CheckEmail(string emailAddress)
			{
			var args = new CheckEmailArgs
				{
				EmailAddress = emailAddress
				};

			await _client.CheckEmail(args);
			}

		public async Task ValidateEmail(string emailAddress, Action<ValidateEmailReturnObject> handler)
			{
			var args = new ValidateEmailArgs
				{
				EmailAddress = emailAddress
				};

			var response = await _client.ValidateEmail(args);

			handler?.Invoke(response);
			}

		/// <summary>
		/// The mode is sent as its integer value, so the order of PhoneValidationMode members must
		/// match what the server expects.
		/// </summary>
		public async Task CheckPhoneNumber(string phoneNumber, PhoneValidationMode mode = PhoneValidationMode.Default)
			{
			var args = new ValidatePhoneNumberParams
				{
				PhoneNumber = phoneNumber,
				Mode = (int)mode
				};

			await _client.ValidatePhoneNumber(args);
			}

		/// <summary>
		/// The award is issued before the coupon caches are cleared, so a failed call leaves those
		/// caches as they were.
		/// </summary>
		public async Task IssueAward(string id)
			{
			var args = new IssueAwardArgs
				{
				ID = id
				};

			await _client.IssueAward(args);

			// The award changed the customer's coupons: the cached lists are read from the server again.
			_db.CachedGetCoupons.ClearAllCachedData();
			_db.CachedGetRedeemedCoupons.ClearAllCachedData();
			}

		public async Task CreateReferralRequest(CreateReferralRequestArgs args)
		{
			await _client.CreateReferralRequest(args);
		}

		/// <summary>
		/// Uses the same args type as CheckEmail, with only EmailAddress set; like CheckEmail, it
		/// reports only through completion or an exception.
		/// </summary>
		public async Task CheckReferral(string emailAddress)
		{
			var args = new CheckEmailArgs
			{
				EmailAddress = emailAddress
			};

			await _client.CheckReferral(args);
		}

		public async Task SaveCustomerFeedback(SaveCustomerFeedbackParams args)
		{
			await _client.SaveCustomerFeedback(args);
		}

		public async Task SaveCancellationRequest(SaveCancellationRequestArgs args)
		{
			await _client.SaveCancellationRequest(args);
		}

		public async Task ConvertToDelivery(ConvertToDeliveryArgs args)
		{
			await _client.ConvertToDelivery(args);
		}

		/// <summary>
		/// The server reply is passed to the handler unchanged; a null handler is skipped, but the
		/// call still runs.
		/// </summary>
		public async Task CheckPaymentStatus(CheckPaymentStatusParams args, Action<CustomerPaymentStatus> handler)
			{
			var response = await _client.CheckPaymentStatus(args);

			handler?.Invoke(response);
			}

		/// <summary>
		/// Same pattern as CheckPaymentStatus: the unchanged reply goes to the optional handler.
		/// </summary>
		public async Task PayCustomerOrders(PayCustomerOrdersParams args, Action<List<CustomerPaymentData>> handler)
			{
			var response = await _client.PayCustomerOrders(args);

			handler?.Invoke(response);
			}

		/// <summary>
		/// The UI address model is converted to the API Address type before the lookup, and the
		/// list of stops is passed to the handler unchanged.
		/// </summary>
		public async Task RetrieveMultiCustomerStopsByAddress(AddressModel args, Action<List<MultiCustomerStop>> handler)
			{
			var address = args.ToAddress();

			var response = await _client.RetrieveMultiCustomerStopsByAddress(address);

			handler?.Invoke(response);
			}
	}

}
