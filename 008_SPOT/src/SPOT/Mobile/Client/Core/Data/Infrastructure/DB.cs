using System;
using Newtonsoft.Json;
using SQLite;
using SQLiteNetExtensions.Extensions;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.Data.Infrastructure
{
    /// <summary>
    /// The app's SQLite store: the JSON key/value cache, the single-row session and local storage, and the coupon tables.
    /// </summary>
    public class DB
    {
        private static readonly object _sync = new object();
        private static DB _instance;
        private static ISQLiteConnectionProvider _provider;

        public KeyValuePairTable KeyValuePairs { get; }
        public SessionStorageTable SessionStorage { get; }
        public DBTable<LocalStorage> LocalStorage { get; }
        public DBTable<CachedGetCouponsItem> CachedGetCoupons { get; }
        public DBTable<CachedGetRedeemedCouponsItem> CachedGetRedeemedCoupons { get; }
        public CouponImageTable CachedGetCouponImage { get; }

        public static DB Instance(ISQLiteConnectionProvider provider)
        {
            lock (_sync)
            {
                if (_instance == null || _provider != provider)
                {
                    _instance = new DB(provider.GetConnection());
                    _provider = provider;
                }
                return _instance;
            }
        }

        private DB(SQLiteConnection connection)
        {
            KeyValuePairs = new KeyValuePairTable(connection);
            SessionStorage = new SessionStorageTable(connection);
            LocalStorage = new DBTable<LocalStorage>(connection);
            CachedGetCoupons = new DBTable<CachedGetCouponsItem>(connection);
            CachedGetRedeemedCoupons = new DBTable<CachedGetRedeemedCouponsItem>(connection);
            CachedGetCouponImage = new CouponImageTable(connection);
        }
    }

    public class DBTable<T> where T : new()
    {
        protected readonly SQLiteConnection _connection;

        public DBTable(SQLiteConnection connection)
        {
            _connection = connection;
            lock (_connection)
            {
                _connection.CreateTable<T>();
            }
        }

        public T GetOrNull(object primaryKey)
        {
            lock (_connection)
            {
                return _connection.GetWithChildren<T>(primaryKey);
            }
        }

        public System.Collections.Generic.List<T> GetAllWithChildren()
        {
            lock (_connection)
            {
                return _connection.GetAllWithChildren<T>();
            }
        }

        public void Save(T item)
        {
            lock (_connection)
            {
                _connection.InsertOrReplaceWithChildren(item);
            }
        }

        public void SaveWithChildren(T item)
        {
            Save(item);
        }

        public void ClearAllCachedData()
        {
            lock (_connection)
            {
                _connection.DeleteAll<T>();
            }
        }
    }

    public class SessionStorageTable : DBTable<SessionStorage>
    {
        public SessionStorageTable(SQLiteConnection connection) : base(connection) { }

        public SessionStorage GetSessionOrNull()
        {
            return GetOrNull(0);
        }
    }

    public class CouponImageTable : DBTable<CachedGetCouponImage>
    {
        public CouponImageTable(SQLiteConnection connection) : base(connection) { }

        public CachedGetCouponImage GetCouponImage(GetCouponImageArgs args)
        {
            lock (_connection)
            {
                return _connection.Table<CachedGetCouponImage>().FirstOrDefault(i => i.CouponInstanceID == args.CouponInstanceID);
            }
        }

        public void SetCouponImage(GetCouponImageArgs args, GetCouponImageReturnObject image)
        {
            var cached = AutoMapper.Mapper.Map<CachedGetCouponImage>(image);
            cached.CouponInstanceID = args.CouponInstanceID;
            lock (_connection)
            {
                ClearCouponImage(args);
                _connection.Insert(cached);
            }
        }

        public void ClearCouponImage(GetCouponImageArgs args)
        {
            lock (_connection)
            {
                _connection.Table<CachedGetCouponImage>().Delete(i => i.CouponInstanceID == args.CouponInstanceID);
            }
        }
    }

    public class KeyValuePairTable : DBTable<KeyValuePair>
    {
        public KeyValuePairTable(SQLiteConnection connection) : base(connection) { }

        public KeyValuePairQueryResult<T> Get<T>(string key)
        {
            var result = new KeyValuePairQueryResult<T>();
            var pair = GetOrNull(key);
            if (pair == null)
            {
                return result;
            }

            try
            {
                result.Value = JsonConvert.DeserializeObject<T>(pair.StringValue);
                result.HasValue = true;
            }
            catch (Exception e)
            {
                result.JSONInvalid = true;
                result.Exception = e;
            }
            return result;
        }

        public void Put(string key, object value)
        {
            Save(new KeyValuePair { Key = key, StringValue = JsonConvert.SerializeObject(value) });
        }

        public void DeleteKey(string key)
        {
            lock (_connection)
            {
                _connection.Delete<KeyValuePair>(key);
            }
        }

        public void ClearAllCachedDataExceptMetaStoreCache()
        {
            lock (_connection)
            {
                _connection.Table<KeyValuePair>().Delete(p => p.Key != RecordKeys.MetaStoreCache);
            }
        }
    }
}
