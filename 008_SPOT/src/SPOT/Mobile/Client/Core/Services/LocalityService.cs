/*
 * Obtains locality settings through the cached API manager and forwards each result the manager
 * reports to the caller's handler. Both overloads follow the same pattern: every reported result
 * is appended to a local list, then the first entry with that callback type is looked up and its
 * payload passed on. The handler therefore runs once for each result the manager reports.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using SPOT.Mobile.Client.Core.Managers;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Core.Services
{
    public class LocalityService
    {
        private readonly ILog _log;
        private readonly SPOTAPIClient _client;
        private readonly CachedSPOTAPIManager _cachedApi;

        public LocalityService(CachedSPOTAPIManager cachedApi, SPOTAPIClient client, ILog log)
        {
            _cachedApi = cachedApi;
            _client = client;
            _log = log;
        }

        /// <summary>
        /// Get the localities settings.
        /// </summary>
        /// <param name="handler">Callback for processing the localities settings.</param>
        public async Task GetLocalitySettings(Action<LocalitySettingsReturnObject> handler, CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            var responses = new List<CachedResult<LocalitySettingsReturnObject>>();

            // The lookup goes by callback type rather than using r directly, so if two results
            // share a type, the handler receives the first one again rather than the newer one.
            Action<CallbackType> process = (t) =>
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);
                if (response != null)
                {
                    handler?.Invoke(response.Result);
                }
            };

            // WhenAll wraps a single task here, so the method completes when the manager's call
            // does. Null is passed as the manager's arguments.
            await Task.WhenAll(
                _cachedApi.GetLocalitySettings(null, r =>
                {
                    responses.Add(r);
                    process(r.CallbackType);
                }, cachePolicy));
        }

        /// <summary>
        /// Same flow as the parameterless overload, except that the given args are forwarded to the
        /// manager; cachePolicy defaults to OnlyActualData here too.
        /// </summary>
        public async Task GetLocalitySettings(GetLocalitySettingsParams args, Action<LocalitySettingsReturnObject> handler,
            CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            var responses = new List<CachedResult<LocalitySettingsReturnObject>>();

            Action<CallbackType> process = (t) =>
            {
                var response = responses.FirstOrDefault(x => x.CallbackType == t);
                if (response != null)
                {
                    handler?.Invoke(response.Result);
                }
            };

            await Task.WhenAll(_cachedApi.GetLocalitySettings(args, r =>
            {
                responses.Add(r);
                process(r.CallbackType);
            }, cachePolicy));
        }
    }
}
