/*
 * Reads, saves and clears the app's LocalStorage record through the DB wrapper. When nothing is
 * stored, reading returns a new LocalStorage, so callers always get a non-null object to fill in
 * and pass to SaveLocalStorage.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Data.Infrastructure;

namespace SPOT.Mobile.Client.Core.Services
{
    public class StorageService
    {
        private readonly DB _db;
        private readonly ILog _log;

        public StorageService(DB db, ILog log)
        {
            _db = db;
            _log = log;
        }

        public LocalStorage GetLocalStorage()
        {
            // Only the record under key 0 is read. The fallback instance is not written to the
            // database.
            return _db.LocalStorage.GetOrNull(0) ?? new LocalStorage();
        }

        public void SaveLocalStorage(LocalStorage storage)
        {
            _db.LocalStorage.Save(storage);
        }

        public void ClearLocalStorage()
        {
            _db.LocalStorage.ClearAllCachedData();
        }
    }
}
