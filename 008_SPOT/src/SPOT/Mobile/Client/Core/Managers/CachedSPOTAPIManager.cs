/*
 * Serves server data to callers through a local cache. Each public Get method pairs a read from
 * the local DB with a call through SPOTAPIClient and passes both to ExecuteCachedRequest. That
 * method uses the CachePolicy to choose which of the two to run and reports each result to the
 * caller's callback, tagged as CachedData or ActualData. Server results are written back into the
 * store before they are returned, in most methods after AutoMapper maps them into cache entities,
 * so the next cached read sees them. Most results live under one RecordKeys entry in the key-value
 * store, while coupons, redeemed coupons and coupon images have their own tables, and ClearCache
 * empties these stores.
 */
using System;
using System.Linq;
using AutoMapper;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Data;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Core.Managers
{
    /// <summary>
    /// Holds no cache state of its own beyond the injected dependencies; all cached data lives in
    /// the DB, so instances sharing one DB see the same cache.
    /// </summary>
    public class CachedSPOTAPIManager
    {
        #region Private members

        /// <summary>
        /// Local store whose KeyValuePairs, SessionStorage, CachedGetCoupons,
        /// CachedGetRedeemedCoupons and CachedGetCouponImage parts are the cache that the methods
        /// below read and write.
        /// </summary>
        private readonly DB _db;
        /// <summary>
        /// Server access used by every fetch path; its answers are what get cached.
        /// </summary>
        private readonly SPOTAPIClient _client;
        private readonly ILog _log;

        #endregion Private members

        #region Public constructors

        public CachedSPOTAPIManager(DB db, SPOTAPIClient client, ILog log)
        {
            _db = db;
            _client = client;
            _log = log;
        }

        #endregion Public constructors

        /// <summary>
        /// Asks the server first and falls back to the locally stored session only when that call
        /// throws SPOTAPIException; a missing session counts as not authenticated, and exceptions
        /// of other types reach the caller.
        /// </summary>
        public async Task<bool> IsAuthenticated()
        {
            try
            {
                // The OS description is sent with the session request, and a successful server
                // answer takes precedence over any cached session, even when it reports not
                // authenticated.
                var bannersSession = await _client.GetCurrentSession(_client.OSDescription);
                return bannersSession.IsAuthenticated;
            }
            catch (SPOTAPIException)
            {
                // see if session is cached locally
                var currSession = _db.SessionStorage.GetSessionOrNull();
                // Comparing with true turns the null produced by the null-conditional into false
                // when no session is stored.
                return currSession?.IsAuthenticated == true;
            }
        }
        

        #region ExecuteCachedRequest

        /// <summary>
        /// Reports each non-null cached result, and each fetched result whatever its value, to
        /// callback as it arrives, so under CachedAndActualData the caller can be called twice,
        /// first with cached and then with fresh data. cachedFunc must return null to signal a
        /// miss, while a null from actualFunc is still passed on as ActualData. Only
        /// SPOTAPINetworkConnectException from actualFunc is absorbed here; any other exception,
        /// from either function or from callback, propagates to the awaiting caller.
        /// </summary>
        private async Task ExecuteCachedRequest<T>(Action<CachedResult<T>> callback, CachePolicy cachePolicy,
            Func<T> cachedFunc, Func<Task<T>> actualFunc) where T : class
        {
            // Also set after a successful fetch, so the final check fails only when no callback
            // has been made at all.
            var cachedDataAvalable = false;
            var actualDataAvailable = false;

            // The cache is read for OnlyCachedData, CachedAndActualData and CachedOrActualData;
            // OnlyActualData skips it.
            var withCachedData = cachePolicy == CachePolicy.OnlyCachedData
                                 || cachePolicy == CachePolicy.CachedAndActualData
                                 || cachePolicy == CachePolicy.CachedOrActualData;

            if (withCachedData)
            {
                // cachedFunc runs before the first await, so the cached callback fires
                // synchronously before the method yields to its caller.
                var cachedData = cachedFunc.Invoke();
                if (cachedData != null)
                {
                    cachedDataAvalable = true;
                    callback.Invoke(new CachedResult<T>(cachedData, CallbackType.CachedData));
                }
            }

            // Example: CachedOrActualData with a cache hit gives one CachedData callback and no
            // server call, while with a miss it fetches. CachedAndActualData fetches even after a
            // hit, and OnlyCachedData never fetches.
            var withActualData = cachePolicy == CachePolicy.OnlyActualData
                                 || cachePolicy == CachePolicy.CachedAndActualData
                                 || (cachePolicy == CachePolicy.CachedOrActualData && !cachedDataAvalable);

            if (withActualData)
            {
                // A connection failure is swallowed so that cached data already delivered stands;
                // whether the caller learns of the failure is decided by the check below.
                try
                {
                    // Cache writes happen inside actualFunc, after the server answers and before
                    // the callback sees the result.
                    var actualData = await actualFunc.Invoke();

                    cachedDataAvalable = true;
                    actualDataAvailable = true;

                    callback.Invoke(new CachedResult<T>(actualData, CallbackType.ActualData));
                }
                catch (SPOTAPINetworkConnectException)
                {
                }
            }

            // Reached without any callback when the cache missed and the fetch was either skipped
            // or failed to connect. With OnlyCachedData and an empty cache this throws the network
            // exception although no request was made, and any CachePolicy value other than the
            // four tested reads and fetches nothing and also ends here.
            if (!cachedDataAvalable && !actualDataAvailable)
            {
                throw new SPOTAPINetworkConnectException();
            }

        }

        #endregion ExecuteCachedRequest


        #region IMPLEMENTED CACHED API METHODS

        /// <summary>
        /// One record key holds the settings whatever args are passed, so a cached read returns
        /// what the most recent fetch stored, and each fetch overwrites it.
        /// </summary>
        public async Task GetLocalitySettings(GetLocalitySettingsParams args,
            Action<CachedResult<LocalitySettingsReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    // HasValue is false when the key has no entry, which is treated as a miss.
                    var res = _db.KeyValuePairs.Get<CachedGetLocalitySettings>(RecordKeys.CachedGetLocalitySettings);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    // The static AutoMapper Mapper turns the cache entity back into the API return
                    // type; the fetch path maps the other way.
                    return Mapper.Map<LocalitySettingsReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetLocalitySettings(args);

                    var cachedResult = Mapper.Map<CachedGetLocalitySettings>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetLocalitySettings, cachedResult);
                    return result;
                });
        }
        
        /// <summary>
        /// Both fetch variants write the same key, so the entry reflects whichever variant was
        /// fetched last; the barcode check in the cached read keeps an entry without a barcode from
        /// being served to a barcode request.
        /// </summary>
        public async Task GetCustomer(bool withBarcode,
            Action<CachedResult<GetCustomerReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetCustomer>(RecordKeys.CachedGetCustomer);
                    // A customer cached without barcodes is not the one asked for with them.
                    if (!res.HasValue || (withBarcode && res.Value.CustomerKeyBarcode == null))
                    {
                        return null;
                    }

                    return Mapper.Map<GetCustomerReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    GetCustomerReturnObject result;
                    // The flag only picks the server endpoint; the mapping and cache write after
                    // it are the same for both.
                    if (withBarcode)
                    {
                        result = await _client.GetCustomerWithBarcode();
                    }
                    else
                    {
                        result = await _client.GetCustomer();
                    }
                    
                    var cachedResult = Mapper.Map<CachedGetCustomer>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetCustomer, cachedResult);
                    return result;
                });
        }

        public async Task GetPreferences(
            Action<CachedResult<GetPreferencesListReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    // Cached as a list of items under one key; the mapping turns the list back
                    // into the return object.
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetPreferencesItem>>(RecordKeys.CachedGetPreferences);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetPreferencesListReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetPreferences();

                    // Substituting an empty object also means the empty answer is cached and
                    // returned as ActualData rather than null.
                    if (result == null)
                    {
                        // this is necessary to avoid exceptions caused by the server returning an empty array for this api instead of an empty or filled out object.
                        result = new GetPreferencesListReturnObject();
                    }

                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetPreferencesItem>>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetPreferences, cachedResult);
                    return result;
                });
        }

        /// <summary>
        /// Only CustomerConnectSettings is cached. A cached read builds a new
        /// GetSettingsReturnObject with just that property set, so other properties of a fresh
        /// result do not appear on the cached path.
        /// </summary>
        public async Task GetSettings(
            Action<CachedResult<GetSettingsReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetSettings_CustomerConnectSettings>(RecordKeys.CustomerConnectSettings);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return new GetSettingsReturnObject
                    {
                        CustomerConnectSettings = Mapper.Map<GetSettingsReturnObject_CustomerConnectSettings>(res.Value)
                    };
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetSettings();
                    if (result != null)
                    {
                        // Stamps the settings with the device's local time of the fetch before
                        // caching, so the cached copy carries when it was retrieved.
                        result.CustomerConnectSettings.Timestamp = DateTime.Now;
                    }
                    else
                    {
                        // A null answer becomes an empty object so that reading
                        // CustomerConnectSettings below does not dereference a null outer object.
                        result = new GetSettingsReturnObject();
                    }
                    var cachedResult = Mapper.Map<CachedGetSettings_CustomerConnectSettings>(result.CustomerConnectSettings);
                    _db.KeyValuePairs.Put(RecordKeys.CustomerConnectSettings, cachedResult);
                    return result;
                });
        }


        /// <summary>
        /// Same single-key pattern as GetLocalitySettings, with no caller arguments.
        /// </summary>
        public async Task GetCreditCardSettings(
            Action<CachedResult<GetCreditCardSettingsReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetCreditCardSettings>(RecordKeys.CachedGetCreditCardSettings);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetCreditCardSettingsReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    // The answer is not null-checked here; it is mapped, cached and returned as
                    // received.
                    var result = await _client.GetCreditCardSettings();

                    var cachedResult = Mapper.Map<CachedGetCreditCardSettings>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetCreditCardSettings, cachedResult);
                    return result;
                });
        }

        /// <summary>
        /// Cached as a list under one key, like GetPreferences, with the same empty-object
        /// substitution for a null answer.
        /// </summary>
        public async Task GetStates(
            Action<CachedResult<GetStatesListReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetStatesItem>>(RecordKeys.CachedGetStates);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetStatesListReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetStates();

                    if (result == null)
                    {
                        // this is necessary to avoid exceptions caused by the server returning an empty array for this api instead of an empty or filled out object.
                        result = new GetStatesListReturnObject();
                    }

                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetStatesItem>>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetStates, cachedResult);
                    return result;
                });
        }

        /// <summary>
        /// The V1 record key keeps this list apart from the GetNotificationsV2 record, so the two
        /// cache independently.
        /// </summary>
        public async Task GetNotifications(
            Action<CachedResult<GetNotificationsListReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetNotificationsItem>>(RecordKeys.CachedGetNotificationsV1);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetNotificationsListReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    // A null answer is replaced by an empty object, which is what then gets
                    // mapped, cached and returned.
                    var result = await _client.GetNotifications() ?? new GetNotificationsListReturnObject();

                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetNotificationsItem>>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetNotificationsV1, cachedResult);
                    return result;
                });
        }

        /// <summary>
        /// Same pattern as GetNotifications against its own record key, caching a single object
        /// rather than a list.
        /// </summary>
        public async Task GetNotificationsV2(
            Action<CachedResult<GetNotificationsV2ReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetNotificationsV2>(RecordKeys.CachedGetNotificationsV2);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetNotificationsV2ReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetNotificationsV2() ?? new GetNotificationsV2ReturnObject();

                    var cachedResult = Mapper.Map<CachedGetNotificationsV2>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetNotificationsV2, cachedResult);
                    return result;
                });
        }

        /// <summary>
        /// Coupon rows are kept in their own table and tagged with the IncludeHistory flag of the
        /// request that fetched them, so results with and without history are cached side by side.
        /// A cached read returns only rows whose flag matches args, and finding none is a miss.
        /// </summary>
        public async Task GetCoupons(GetCouponsArgs args,
            Action<CachedResult<GetCouponsListReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.CachedGetCoupons.GetAllWithChildren().Where(c => c.IncludeHistory == args.IncludeHistory).ToList();
                    if (res.Count == 0)
                    {
                        return null;
                    }

                    return Mapper.Map<GetCouponsListReturnObject>(res);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetCoupons(args) ?? new GetCouponsListReturnObject();

                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetCouponsItem>>(result);
                    // Tags every new row with the request's flag before saving, so the cached
                    // read's filter can find them later.
                    cachedResult.ForEach(c => c.IncludeHistory = args.IncludeHistory);
                    // Snapshots all rows of both flags before the clear; the snapshot supplies the
                    // rows to restore and the old image version keys to compare against.
                    var currentData = _db.CachedGetCoupons.GetAllWithChildren();

                    // The new detail-level follows the "show most data" rule - just overwrite/delete as necessary
                    // current data did not follow the rule in all cases, thus need to be vary of duplicate key
                    _db.CachedGetCoupons.ClearAllCachedData();
                    // Rows of the other flag are restored, but rows of this flag are not, so
                    // coupons missing from the new answer drop out of the cache. Example: the
                    // cache holds A and B with IncludeHistory false and C with true; a false fetch
                    // returning A and D restores C and saves A and D.
                    currentData.Where(c => c.IncludeHistory != args.IncludeHistory).ToList().ForEach(_db.CachedGetCoupons.SaveWithChildren);

                    // image caching works as follows
                    // for each new coupon, check if there was a previously cached image with the same ID AND the exact same hash as the image we just received
                    // if it is different, clear the cachedimage for that coupon
                    // do the insertion so that the most recent variant is preserved
                    foreach (var cachedCoupon in cachedResult)
                    {
                        // The snapshot is not filtered by flag, so the first row with this ID from
                        // either flag supplies the old version key.
                        var existingCoupon = currentData.FirstOrDefault(c => c.ID.Equals(cachedCoupon.ID));
                        if (existingCoupon != null)
                        {
                            // string.Compare treats two nulls as equal and a null as different
                            // from any string, so a version key appearing or disappearing also
                            // clears the image. Coupons absent from the snapshot leave the image
                            // store untouched.
                            if (string.Compare(existingCoupon.DisplayImageVersionKey,
                                    cachedCoupon.DisplayImageVersionKey) != 0)
                            {
                                // the existing image version is different from the one we just loaded - clear the image cache for this coupon
                                _db.CachedGetCouponImage.ClearCouponImage(new GetCouponImageArgs{CouponInstanceID = cachedCoupon.ID});
                            }
                        }

                        // Saved only after the image check, one row at a time together with its
                        // children.
                        _db.CachedGetCoupons.SaveWithChildren(cachedCoupon);
                    }

                    return result;
                });
        }

        /// <summary>
        /// Same table-and-image scheme as GetCoupons without the history flag: each fetch replaces
        /// every cached redeemed coupon with the new list.
        /// </summary>
        public async Task GetRedeemedCoupons(
            Action<CachedResult<GetRedeemedCouponsListReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.CachedGetRedeemedCoupons.GetAllWithChildren();
                    if (res.Count == 0)
                    {
                        return null;
                    }

                    return Mapper.Map<GetRedeemedCouponsListReturnObject>(res);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetRedeemedCoupons() ?? new GetRedeemedCouponsListReturnObject();

                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetRedeemedCouponsItem>>(result);
                    // Taken before the clear so that the old image version keys are still
                    // available for the comparison below.
                    var currentData = _db.CachedGetRedeemedCoupons.GetAllWithChildren();

                    // The new detail-level follows the "show most data" rule - just overwrite/delete as necessary
                    // current data did not follow the rule in all cases, thus need to be vary of duplicate key
                    _db.CachedGetRedeemedCoupons.ClearAllCachedData();

                    // image caching works as follows
                    // for each new coupon, check if there was a previously cached image with the same ID AND the exact same hash as the image we just received
                    // if it is different, clear the cachedimage for that coupon
                    // do the insertion so that the most recent variant is preserved
                    foreach (var cachedRedeemedCoupon in cachedResult)
                    {
                        // Example: a coupon cached with version key k1 and now returned with k2
                        // has its cached image cleared before the new row is saved; if it comes
                        // back with k1, the image stays.
                        var existingRedeemedCoupon = currentData.FirstOrDefault(c => c.ID.Equals(cachedRedeemedCoupon.ID));
                        if (existingRedeemedCoupon != null)
                        {
                            if (string.Compare(existingRedeemedCoupon.DisplayImageVersionKey,
                                    cachedRedeemedCoupon.DisplayImageVersionKey) != 0)
                            {
                                // the existing image version is different from the one we just loaded - clear the image cache for this coupon
                                _db.CachedGetCouponImage.ClearCouponImage(new GetCouponImageArgs { CouponInstanceID = cachedRedeemedCoupon.ID });
                            }
                        }
                        _db.CachedGetRedeemedCoupons.SaveWithChildren(cachedRedeemedCoupon);
                    }

                    return result;
                });
        }

        /// <summary>
        /// Images are stored per args through CachedGetCouponImage rather than under one record
        /// key, so each coupon's image caches separately; the coupon methods above clear an entry
        /// when its version key changes.
        /// </summary>
        public async Task GetCouponImage(GetCouponImageArgs args,
            Action<CachedResult<GetCouponImageReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = this._db.CachedGetCouponImage.GetCouponImage(args);
                    if (res == null)
                    {
                        return null;
                    }

                    return Mapper.Map<GetCouponImageReturnObject>(res);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetCouponImage(args);
                    // A null answer is not stored, which leaves any earlier image in place, and
                    // the caller gets an empty object as ActualData instead of null.
                    if (result != null)
                    {
                        _db.CachedGetCouponImage.SetCouponImage(args, result);
                    }

                    return result ?? new GetCouponImageReturnObject();
                });
        }

        /// <summary>
        /// Passes null as the list argument to GetStoreList and caches whatever list comes back
        /// under one key.
        /// </summary>
        public async Task GetStores(
            Action<CachedResult<GetStoreListReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetStoresItem>>(RecordKeys.CachedGetStores);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetStoreListReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetStoreList(null) ?? new GetStoreListReturnObject();

                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetStoresItem>>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetStores, cachedResult);
                    return result;
                });
        }
        
        /// <summary>
        /// One record holds invoices for every filter type, each item tagged with FilterTypeId. A
        /// cached read returns only the items of args.FilterTypeID and misses when there are none;
        /// other fields of args play no part in the match.
        /// </summary>
        public async Task GetInvoiceList(GetInvoiceListArgs args,
            Action<CachedResult<GetInvoiceListReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetInvoicesItem>>(RecordKeys.CachedGetInvoices);
                    if (res.HasValue && res.Value.Any(x => x.FilterTypeId == args.FilterTypeID))
                    {
                        var eligibleResult = res.Value.Where(x => x.FilterTypeId == args.FilterTypeID).ToList();
                        return Mapper.Map<GetInvoiceListReturnObject>(eligibleResult);
                    }

                    return null;
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetInvoiceList(args) ?? new GetInvoiceListReturnObject();
                    
                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetInvoicesItem>>(result);
                    var existingResult = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetInvoicesItem>>(RecordKeys.CachedGetInvoices);
                    // Items of other filter types are kept, while existing items of this filter
                    // type are dropped in favour of the new ones. Example: the record holds types
                    // 1 and 2, and a fetch for type 2 keeps the type-1 items and swaps the type-2
                    // items for the fresh list.
                    var cachedResultOthers = existingResult.HasValue ? existingResult.Value.Where(x => x.FilterTypeId != args.FilterTypeID).ToList() : new System.Collections.Generic.List<CachedGetInvoicesItem>();

                    foreach (var item in cachedResult)
                    {
                        // Tagging has to happen before the merge and write so that the cached read
                        // can select these items later.
                        item.FilterTypeId = args.FilterTypeID;
                    }

                    // Union also drops repeated items, as judged by the item type's default
                    // equality.
                    var newResult = cachedResultOthers.Union(cachedResult).ToList();
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetInvoices, newResult);

                    return result;
                });
        }

        /// <summary>
        /// The record key does not include args, so a cached read returns whichever summary was
        /// fetched last.
        /// </summary>
        public async Task GetReadyOrdersSummary(GetReadyOrdersSummaryParams args,
            Action<CachedResult<GetReadyOrdersSummaryResponse>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetReadyOrdersSummary>(RecordKeys.CachedGetReadyOrdersSummary);

                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetReadyOrdersSummaryResponse>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetReadyOrdersSummary(args) ?? new GetReadyOrdersSummaryResponse();

                    var cachedResult = Mapper.Map<CachedGetReadyOrdersSummary>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetReadyOrdersSummary, cachedResult);

                    return result;
                });
        }

        /// <summary>
        /// Stored as a list under one key and mapped back to the return object on cached reads; a
        /// null answer is cached as an empty object.
        /// </summary>
        public async Task GetRouteDeliveryZones(
            Action<CachedResult<GetRouteDeliveryZonesReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetRouteDeliveryZonesItem>>(RecordKeys.CachedGetRouteDeliveryZones);

                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetRouteDeliveryZonesReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetRouteDeliveryZones() ?? new GetRouteDeliveryZonesReturnObject();
                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetRouteDeliveryZonesItem>>(result);

                    _db.KeyValuePairs.Put(RecordKeys.CachedGetRouteDeliveryZones, cachedResult);

                    return result;
                });
        }

        /// <summary>
        /// Takes no caller arguments: the server is asked with the same fixed value on every call,
        /// and its answer is mapped, cached and returned without a null check.
        /// </summary>
        public async Task GetProspectiveRouteVisits(
            Action<CachedResult<GetProspectiveRouteVisitsReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetProspectiveRouteVisits>(RecordKeys.CachedGetProspectiveRouteVisits);

                    if (!res.HasValue || res == null)
                    {
                        return null;
                    }
                    return Mapper.Map<GetProspectiveRouteVisitsReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.GetProspectiveRouteVisits(304);
                    var cachedResult = Mapper.Map<CachedGetProspectiveRouteVisits>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetProspectiveRouteVisits, cachedResult);

                    return result;
                });
        }

        /// <summary>
        /// Fetched through RetrieveGiftCards; a null answer becomes an empty object before it is
        /// cached, so an empty result is stored and returned rather than null.
        /// </summary>
        public async Task GetGiftCards(
            Action<CachedResult<RetrieveGiftCardsReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy
                , cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGiftCardInfoItem>>(RecordKeys.CachedGiftCards);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<RetrieveGiftCardsReturnObject>(res.Value);
                }
                , actualFunc: async () =>
                {
                    var result = await _client.RetrieveGiftCards() ?? new RetrieveGiftCardsReturnObject();

                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGiftCardInfoItem>>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGiftCards, cachedResult);
                    return result;
                });
        }
        
        /// <summary>
        /// A stored but empty list counts as a miss, so under CachedOrActualData an empty table is
        /// fetched again each time. The record key does not include args.
        /// </summary>
        public async Task GetPriceTable(GetPriceTableArgs args, Action<CachedResult<GetPriceTableReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy,
                cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetPriceTable>>(RecordKeys.CachedGetPriceTable);

                    if (!res.HasValue || !res.Value.Any())
                    {
                        return null;
                    }

                    return Mapper.Map<GetPriceTableReturnObject>(res.Value);
                },
                actualFunc: async () =>
                {
                    var result = await _client.GetPriceTable(args) ?? new GetPriceTableReturnObject();
                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetPriceTable>>(result);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetPriceTable, cachedResult);

                    return result;
                });
        }

        /// <summary>
        /// Whatever the server returns is cached unfiltered; the IncludeDisabled filter applies
        /// only to what the caller receives, on both the cached and the fetch path.
        /// </summary>
        public async Task GetLockerBanks(GetLockerBanksParams args, Action<CachedResult<GetLockerBanksReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy,
                cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<System.Collections.Generic.List<CachedGetLockerBanksItem>>(RecordKeys.CachedGetLockerBanks);

                    if (!res.HasValue)
                    {
                        return null;
                    }

                    var cachedResult = Mapper.Map<GetLockerBanksReturnObject>(res.Value);

                    if (!args.IncludeDisabled)
                    {
                        // Disabled banks are collected first and then removed; a bank whose
                        // Disabled is null counts as enabled.
                        var disabledLockerBanks = cachedResult.Where(l => l.Disabled.GetValueOrDefault()).ToArray();
                        cachedResult.RemoveAll(l => disabledLockerBanks.Contains(l));
                    }

                    return cachedResult;
                },
                actualFunc: async () =>
                {
                    var result = await _client.GetLockerBanks(args) ?? new GetLockerBanksReturnObject();
                    var cachedResult = Mapper.Map<System.Collections.Generic.List<CachedGetLockerBanksItem>>(result);
                    _db.KeyValuePairs.DeleteKey(RecordKeys.CachedGetLockerBanks);
                    _db.KeyValuePairs.Put(RecordKeys.CachedGetLockerBanks, cachedResult);

                    // Filtering after the Put keeps the cached record unfiltered, so the order of
                    // these two steps matters.
                    if (!args.IncludeDisabled)
                    {
                        var disabledLockerBanks = result.Where(l => l.Disabled.GetValueOrDefault()).ToArray();
                        result.RemoveAll(l => disabledLockerBanks.Contains(l));
                    }

                    return result;
                });
        }

        /// <summary>
        /// The single record ignores args, so a cached read returns the last bank fetched. A null
        /// answer leaves the previous record in place and reaches the callback as null ActualData.
        /// </summary>
        public async Task GetLockerBank(GetLockerBankParams args, Action<CachedResult<GetLockerBankReturnObject>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy,
                cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetLockerBank>(RecordKeys.CachedGetLockerBank);

                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<GetLockerBankReturnObject>(res.Value);
                },
                actualFunc: async () =>
                {
                    var result = await _client.GetLockerBank(args);

                    if (result != null)
                    {
                        var cachedResult = Mapper.Map<CachedGetLockerBank>(result);
                        _db.KeyValuePairs.DeleteKey(RecordKeys.CachedGetLockerBank);
                        _db.KeyValuePairs.Put(RecordKeys.CachedGetLockerBank, cachedResult);
                    }

                    return result;
                });
        }

        /// <summary>
        /// Same shape as GetLockerBank: only a non-null answer replaces the record, and a null one
        /// is passed to the callback unchanged.
        /// </summary>
        public async Task GetLockerOrders(Action<CachedResult<LockerOrders>> callback, CachePolicy cachePolicy)
        {
            await this.ExecuteCachedRequest(callback, cachePolicy,
                cachedFunc: () =>
                {
                    var res = _db.KeyValuePairs.Get<CachedGetLockerOrders>(RecordKeys.CachedGetLockerOrders);
                    if (!res.HasValue)
                    {
                        return null;
                    }

                    return Mapper.Map<LockerOrders>(res.Value);
                },
                actualFunc: async () =>
                {
                    var result = await _client.GetLockerOrders();

                    if (result != null)
                    {
                        var cachedResult = Mapper.Map<CachedGetLockerOrders>(result);

                        _db.KeyValuePairs.DeleteKey(RecordKeys.CachedGetLockerOrders);
                        _db.KeyValuePairs.Put(RecordKeys.CachedGetLockerOrders, cachedResult);
                    }

                    return result;
                });
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Empties the session store, every key-value record except the meta store cache, both
        /// coupon tables and the image store, so cached reads miss until fetches refill them;
        /// IsAuthenticated's offline fallback also reads the session store emptied here.
        /// </summary>
        public void ClearCache()
        {
            // single per-key cache
            _db.SessionStorage.ClearAllCachedData();
            _db.KeyValuePairs.ClearAllCachedDataExceptMetaStoreCache();

            // collection cache

            _db.CachedGetRedeemedCoupons.ClearAllCachedData();
            _db.CachedGetCoupons.ClearAllCachedData();

            _db.CachedGetCouponImage.ClearAllCachedData();
        }

        #endregion Public methods
    }
}
