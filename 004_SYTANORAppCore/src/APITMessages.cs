/*
 * Plain data shapes for a request/response channel: a request carries service, request type,
 * account, session and a string body, and a result carries status, message, exception and
 * cache/cancel flags. ResultObject has [JsonIgnore], so when a result is serialized only
 * ReturnObject carries a payload.
 */
using System;
using Newtonsoft.Json;


namespace SPOT.App.Core
{
    public class APITRequest
    {
        /// <summary>
        /// Defaults to the all-zero GUID text until a caller assigns a service.
        /// </summary>
        public string ServiceID = "00000000-0000-0000-0000-000000000000";
        public string RequestType;
        public string AccountKey;
        public string SessionID;
        public string Body;
    }

    public class APITResult
    {
        /// <summary>
        /// Builds a failed result typed over object that holds the exception; StatusCode, Message
        /// and both payloads keep their defaults.
        /// </summary>
        public static APITResult<object> AsException(Exception ex)
        {
            return new APITResult<object>() { Exception = ex, Failed = true};
        }
    }

    public class APITResult<TResult>
    {
        public string HostName;
        public string Version;
        public bool Failed;
        public int StatusCode;
        public string Message;
        public object ReturnObject;
        [JsonIgnore] public TResult ResultObject;
        public Exception Exception;
        public bool FromCache;
        public bool Cancelled;
    }
}
