/*
 * Keeps one MetaStoreCache object under a fixed key in the database's key-value store. It offers
 * synchronous get, save and clear methods, plus async wrappers that run the same work on a
 * thread-pool thread through Task.Run.
 */
using System.Threading.Tasks;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Data;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Data.Infrastructure;

namespace SPOT.Mobile.Client.Core.Services
{
    public class MetaStoreService
    {
        private readonly DB _db;
        private readonly ILog _log;

        public MetaStoreService(DB db, ILog log)
        {
            _db = db;
            _log = log;
        }

        public Task<MetaStoreCache> GetMetastoreCacheAsync()
        {
            return Task.Run(() => { return GetMetastoreCache(); });
        }

        public Task SaveMetastoreCacheAsync(MetaStoreCache metastoreCache)
        {
            return Task.Run(() => { SaveMetastoreCache(metastoreCache); });
        }

        public MetaStoreCache GetMetastoreCache()
        {
            var msc = _db.KeyValuePairs.Get<MetaStoreCache>(RecordKeys.MetaStoreCache);
            // A missing entry yields a fresh empty cache rather than an error.
            if (msc.HasValue)
                return msc.Value;
            return new MetaStoreCache();
        }

        public void SaveMetastoreCache(MetaStoreCache metastoreCache)
        {
            //Wipe out the old cache
            _db.KeyValuePairs.DeleteKey(RecordKeys.MetaStoreCache);

            // The old entry is deleted first, so saving null leaves no cache stored, the same
            // result as ClearMetastoreCache.
            if (metastoreCache != null)
                _db.KeyValuePairs.Put(RecordKeys.MetaStoreCache, metastoreCache);
        }

        public void ClearMetastoreCache()
        {
            _db.KeyValuePairs.DeleteKey(RecordKeys.MetaStoreCache);
        }
    }
}
