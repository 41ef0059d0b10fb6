/*
 * Keeps string values as JSON text in a SQLite key/value table through one Entity Framework
 * context per DB instance. The typed overloads convert with Newtonsoft.Json and then call the
 * string overloads, which query the KeyValuePair table by Key. The get, set and clear methods
 * catch exceptions and report them in a DBResult or DBTypedResult with Status set to Exception,
 * next to OK and NotFound. Raw SQL deletes clear the change tracker afterwards, so a later update
 * does not meet an entity the context still tracks from before.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Linq;
using Microsoft.EntityFrameworkCore;

namespace SPOT.App.Core
{
    public class DB
    {
        readonly SYTANORTracDBContext SPOTDBContext;

        public DB(string dbPath)
        {
            if (SPOTDBContext == null)
            {
                SPOTDBContext = new SYTANORTracDBContext(dbPath);
                // NoTracking makes queries return detached copies by default, so rows read here
                // are not held by the context.
                SPOTDBContext.ChangeTracker.QueryTrackingBehavior = QueryTrackingBehavior.NoTracking;
            }
        }

        /// <summary>
        /// Calls the string GetValue and copies Status, InstanceID and Exception. Only when the
        /// status is OK and the text is non-empty is it deserialized into TValue; NotFound or an
        /// empty value leaves Result at default(TValue). Invalid JSON for TValue is caught below,
        /// so the call returns Status Exception and InstanceID is lost.
        /// </summary>
        public DBTypedResult<TValue> GetValue<TValue>(string key)
        {
            try
            {
                var res = GetValue(key);
                var ret = new DBTypedResult<TValue>();
                ret.Exception = res.Exception;
                ret.InstanceID = res.InstanceID;
                ret.Status = res.Status;
                if (ret.Status == DBResultStatus.OK)
                {
                    if (!string.IsNullOrEmpty(res.Result))
                    {
                        ret.Result = Newtonsoft.Json.JsonConvert.DeserializeObject<TValue>(res.Result);
                    }
                }
                return ret;
            }
            catch(Exception ex)
            {
                return new DBTypedResult<TValue>() { Status = DBResultStatus.Exception, Exception = ex };
            }
        }

        /// <summary>
        /// On OK, returns the row's InstanceID and raw Value text; NotFound means no row matched.
        /// Key is not a unique column, so if several rows share a key, one of them is returned with
        /// no defined order.
        /// </summary>
        public DBResult GetValue(string key)
        {
            try
            {
                var row = SPOTDBContext.KeyValuePairs.Where(pairs => pairs.Key.Equals((string) key)).AsNoTracking().FirstOrDefault();
                if(row == null)
                {
                    return new DBResult() { Status = DBResultStatus.NotFound };
                }
                return new DBResult() { Status = DBResultStatus.OK, InstanceID = row.InstanceID, Result = row.Value };
            }
            catch(Exception ex)
            {
                return new DBResult() { Status = DBResultStatus.Exception, Exception = ex };
            }
        }

        /// <summary>
        /// Serializes to JSON before storing, so a null value is stored as the text null, and
        /// reading it back into a reference type gives null with Status OK.
        /// </summary>
        public async Task<DBResult> SetValueAsync<TValue>(string key, TValue value)
        {
            try
            {
                var serializedValue = Newtonsoft.Json.JsonConvert.SerializeObject(value);
                return await SetValueAsync(key, serializedValue);
            }
            catch (Exception ex)
            {
                return new DBResult() { Status = DBResultStatus.Exception, Exception = ex };
            }
        }

        /// <summary>
        /// Inserts a row when the key is absent, otherwise overwrites Value on the existing row and
        /// keeps its InstanceID. Both paths save at once and return OK.
        /// </summary>
        public async Task<DBResult> SetValueAsync(string key, string value)
        {
            try
            {
                // Untracked query, so row is a detached copy even if the context already tracks an
                // entity for this key.
                var row = SPOTDBContext.KeyValuePairs.Where(pairs => pairs.Key.Equals(key)).AsNoTracking().FirstOrDefault();
                if(row == null)
                {
                    // An entity added here stays tracked after SaveChangesAsync, so the next set
                    // of the same key finds it in Local below.
                    await SPOTDBContext.KeyValuePairs.AddAsync(new KeyValuePair() { Key = key, Value = value});
                    await SPOTDBContext.SaveChangesAsync();
                    return new DBResult() { Status = DBResultStatus.OK };
                }
                else
                {
                    // When we go to access routes in a list view, we will no longer
                    //      need to mark the row as being tracked, so we can look
                    //      at SPOTDBContext.KeyValuePairs.Local and then just update
                    //      without having to delete/re-add...
                    var localCopy = SPOTDBContext.Set<KeyValuePair>()
                                        .Local
                                        .FirstOrDefault(z => (z.Key??"") == (key??""));
                    if (localCopy != null)
                    {
                        // Update on the detached copy would fail if the context already tracked
                        // another instance with the same primary key, for example the row added by
                        // an earlier call, so that tracked copy is detached first.
                        SPOTDBContext.Entry(localCopy).State = EntityState.Detached;
                    }
                    row.Value = value;
                    // Update marks every column as modified, so the whole row is written back.
                    SPOTDBContext.Update(row);
                    await SPOTDBContext.SaveChangesAsync();
                    return new DBResult() { Status = DBResultStatus.OK };
                }
            }
            catch(Exception ex)
            {
                return new DBResult() { Status = DBResultStatus.Exception, Exception = ex };
            }
        }

        /// <summary>
        /// Runs any SQL text as given, then clears the change tracker, because tracked entities may
        /// no longer match the table after the statement.
        /// </summary>
        public DBResult ExecuteSQLNonQuery(string sql)
        {
            try
            {
                SPOTDBContext.Database.ExecuteSqlRaw(sql);
                SPOTDBContext.ChangeTracker.Clear();
                return new DBResult() { Status = DBResultStatus.OK };
            }
            catch (Exception ex)
            {
                return new DBResult() { Status = DBResultStatus.Exception, Exception = ex };
            }
        }

        /// <summary>
        /// Deletes every row of the table; failures come back as Status Exception from
        /// ExecuteSQLNonQuery.
        /// </summary>
        public DBResult ClearAllValues()
        {
            return ExecuteSQLNonQuery("DELETE FROM KeyValuePair");
        }

        public DBResult ClearValue(string key)
        {
            if(!string.IsNullOrEmpty(key))
            {
                try
                {
                    // The {0} placeholder makes ExecuteSqlRaw pass key as a parameter, so its text
                    // is never spliced into the SQL.
                    SPOTDBContext.Database.ExecuteSqlRaw("DELETE FROM KeyValuePair WHERE Key={0}", key);
                    SPOTDBContext.ChangeTracker.Clear();
                    return new DBResult() { Status = DBResultStatus.OK };
                }
                catch (Exception ex)
                {
                    return new DBResult() { Status = DBResultStatus.Exception, Exception = ex };
                }
            }
            // A null or empty key deletes nothing and still reports OK.
            return DBResult.OK;
        }
    }
}
