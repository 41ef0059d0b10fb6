/*
 * Results that DB returns: Status tells OK, NotFound or Exception, and either the raw JSON text or
 * a deserialized value comes with it. Each read of OK builds a new instance, so callers can change
 * it freely.
 */
using System;

namespace SPOT.App.Core
{
    public class DBResult
    {
        public DBResultStatus Status;
        public int InstanceID;
        public string Result;
        public Exception Exception;

        public static DBResult OK { get { return new DBResult() { Status = DBResultStatus.OK }; } }
    }

    public class DBTypedResult<TValue>
    {
        public DBResultStatus Status;
        public int InstanceID;
        public Exception Exception;
        public TValue Result;

        public static DBResult OK { get { return new DBResult() { Status = DBResultStatus.OK }; } }
    }
}
