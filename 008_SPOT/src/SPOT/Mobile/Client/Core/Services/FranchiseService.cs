/*
 * Fetches franchise data straight from the SPOT API client, converts each response with
 * AutoMapper's static Mapper into a client model, and hands it to the caller's callback instead of
 * returning it. Neither method goes through the cached API manager or the database.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.Data.Infrastructure;
using SPOT.Mobile.Client.Core.Managers;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using AutoMapper;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Services
{
    public class FranchiseService
    {
        private readonly CachedSPOTAPIManager _cachedApi;
        private readonly SPOTAPIClient _client;
        private readonly DB _db;

        public FranchiseService(CachedSPOTAPIManager cachedApi, SPOTAPIClient client, DB db)
        {
            _cachedApi = cachedApi;
            _client = client;
            _db = db;
        }

        /// <summary>
        /// If the client call throws, the exception reaches the awaiting caller and the handler is
        /// not invoked. A null handler simply discards the mapped result, so the call then only has
        /// its network effect.
        /// </summary>
        public async Task GetFranchiseStoreList(GetFranchiseStoreListArgs args, Action<GetStoreListReturnObject> completionHandler)
        {
            var response = await _client.GetFranchiseStoreList(args);
            var storeList = Mapper.Map<GetStoreListReturnObject>(response);
            completionHandler?.Invoke(storeList);
        }

        public async Task GetFranchiseConstituentAppSettings(GetFranchiseConstituentAppSettingsArgs args,
            Action<List<MetaStoreNodeInstance>> completionHandler)
        {
            var response = await _client.GetFranchiseConstituentAppSettings(args);
            var settingsList = Mapper.Map<List<MetaStoreNodeInstance>>(response);
            completionHandler?.Invoke(settingsList);
        }
    }
}
