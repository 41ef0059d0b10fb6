/*
 * Retrieves locker banks, a single bank and locker orders through the cached API manager,
 * forwarding each result it reports to the caller's handler, and posts locker events straight
 * through the API client. The three getters share one shape. Each reported result is appended to a
 * local list, the first entry with the same callback type is fetched back, and its payload is
 * handed on. Task.WhenAll over the single manager task lets the method finish when that call
 * finishes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Managers;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Common.Enums;

namespace SPOT.Mobile.Client.Core.Services
{
    public class LockerService
    {
        private readonly ILog _log;

        private readonly SPOTAPIClient _client;
        private readonly CachedSPOTAPIManager _cachedApi;

        public LockerService(CachedSPOTAPIManager cachedApi, SPOTAPIClient client, ILog log)
        {
            _cachedApi = cachedApi;
            _client = client;
            _log = log;
        }

        public async Task GetLockerBanks(GetLockerBanksParams args, Action<List<LockerBankEntry>> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            var responses = new List<CachedResult<GetLockerBanksReturnObject>>();

            Action<CallbackType> process = (t) =>
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);
                if (response != null)
                {
                    // The payload is cast explicitly to List<LockerBankEntry>; if that conversion
                    // fails, the exception is raised inside the manager's callback.
                    handler?.Invoke((List<LockerBankEntry>)response.Result);
                }
            };

            await Task.WhenAll(_cachedApi.GetLockerBanks(args, r =>
            {
                responses.Add(r);
                process(r.CallbackType);
            }, cachePolicy));
        }

        public async Task GetLockerOrders(Action<LockerOrders> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            var responses = new List<CachedResult<LockerOrders>>();

            Action<CallbackType> raiseCallback = (t) =>
            {
                // Matching by type means a second result with an already-seen type delivers the
                // first payload again.
                var response = responses.FirstOrDefault(x => x.CallbackType == t);
                if (response != null)
                {
                    handler?.Invoke(response.Result);
                }
            };

            // Unlike the other getters, this call takes no arguments, only the callback and the
            // cache policy.
            await Task.WhenAll(_cachedApi.GetLockerOrders(r =>
            {
                responses.Add(r);
                raiseCallback(r.CallbackType);
            }, cachePolicy));
        }

        public async Task GetLockerBank(GetLockerBankParams args, Action<GetLockerBankReturnObject> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            var responses = new List<CachedResult<GetLockerBankReturnObject>>();

            Action<CallbackType> process = (t) =>
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);
                if (response != null)
                {
                    handler?.Invoke(response.Result);
                }
            };

            await Task.WhenAll(_cachedApi.GetLockerBank(args, r =>
            {
                responses.Add(r);
                process(r.CallbackType);
            }, cachePolicy));
        }

        public async Task PostLockerEvent(PostLockerEventParams args)
        {
            // Sends the event directly with no caching; failures propagate to the caller.
            await _client.PostLockerEvent(args);
        }
    }
}
