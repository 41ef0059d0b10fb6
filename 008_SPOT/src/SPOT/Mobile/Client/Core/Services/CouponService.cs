/*
 * Wraps three coupon calls on the cached API manager so callers receive plain result objects
 * instead of cached-result wrappers. Each public method builds its own response list and dispatch
 * lambda. Every callback from the manager is appended to that list, looked up again by its
 * callback type, and its Result is handed to the caller's handler. Because the handler runs inside
 * the manager's callbacks, it fires once per callback rather than once per call. Nothing is shared
 * between calls.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Managers;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SPOT.Mobile.Client.Core.Common.Enums;

namespace SPOT.Mobile.Client.Core.Services
{
    public class CouponService
    {
        private readonly ILog _log;
        private readonly SPOTAPIClient _client;
        private readonly CachedSPOTAPIManager _cachedApi;

        public CouponService(CachedSPOTAPIManager cachedApi
            , SPOTAPIClient client
            , ILog log)
        {
            _cachedApi = cachedApi;
            _client = client;
            _log = log;
        }

        public async Task GetCoupons(GetCouponsArgs args, Action<GetCouponsListReturnObject> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            // Lookups go by callback type, so if two responses arrive with the same type,
            // FirstOrDefault finds the earlier one and the handler receives that earlier result a
            // second time.
            var responses = new List<CachedResult<GetCouponsListReturnObject>>();
            Action<CallbackType> process = t =>
            {
                var resp = responses.FirstOrDefault(x => x.CallbackType == t);
                if (resp != null)
                {
                    // A null handler is allowed; responses are still collected, but nothing is
                    // delivered.
                    handler?.Invoke(resp.Result);
                }
                return;
            };
            // WhenAll over a single task only awaits the manager call, so any fault from it
            // propagates out of this method.
            await Task.WhenAll(new Task[] {
                _cachedApi.GetCoupons(args, r =>
                {
                    responses.Add(r);
                    process(r.CallbackType);
                }, cachePolicy)
            });
        }

        public async Task GetRedeemedCoupons(Action<GetRedeemedCouponsListReturnObject> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            // Uses the same collect-then-dispatch pattern as GetCoupons, but the manager call for
            // redeemed coupons takes no args.
            var responses = new List<CachedResult<GetRedeemedCouponsListReturnObject>>();
            Action<CallbackType> process = t =>
            {
                var resp = responses.FirstOrDefault(x => x.CallbackType == t);
                if (resp != null)
                {
                    handler?.Invoke(resp.Result);
                }
                return;
            };
            await Task.WhenAll(new Task[] {
                _cachedApi.GetRedeemedCoupons(r =>
                {
                    responses.Add(r);
                    process(r.CallbackType);
                }, cachePolicy)
            });
        }

        public async Task GetCouponImage(GetCouponImageArgs args, Action<GetCouponImageReturnObject> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            // Uses the same pattern again, this time keyed to coupon image results.
            var responses = new List<CachedResult<GetCouponImageReturnObject>>();
            Action<CallbackType> process = t =>
            {
                var resp = responses.FirstOrDefault(x => x.CallbackType == t);
                if (resp != null)
                {
                    handler?.Invoke(resp.Result);
                }
                return;
            };
            await Task.WhenAll(new Task[] {
                _cachedApi.GetCouponImage(args, r =>
                {
                    responses.Add(r);
                    process(r.CallbackType);
                }, cachePolicy)
            });
        }
    }
}
