/*
 * Sends every server call as a JSON envelope, POSTed to a single endpoint, that names the request
 * type and carries the account key, the session ID and a Base64-encoded JSON body. Each public
 * method builds a small request object and passes it to ExecuteTRequest. That method first makes
 * sure a session exists (fetching a token through GetSession when needed), then posts through
 * ExecuteRequestAsync and converts the loosely typed ReturnObject into the requested result type.
 * LoginUserAsync must run first, because it sets the account key that every call requires. The
 * credentials it stores in CurrentLoginInfo let ExecuteTRequest log in again and repeat a request
 * when the server reports an expired session. Network failures loop through a Retry/Cancel popup
 * unless retry is disabled, and some lookups read or write copies in SPOTApp.DB under fixed keys
 * according to a CachePolicy.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using DBTransactionResultType = SPOT.App.Core.DBResultStatus;

using Newtonsoft.Json;

using Xamarin.Forms;

namespace SPOT.App.Core
{
    /// <summary>
    /// One instance holds one endpoint and one CurrentLoginInfo, so every call made through it
    /// shares, and may rewrite, the same SessionID and stored credentials.
    /// </summary>
    public class APITChannel
    {
        /// <summary>
        /// Always ends in "/t" or "/T" after the constructor runs, and every request is POSTed to
        /// this exact URL.
        /// </summary>
        private string APIURL = string.Empty;
        /// <summary>
        /// Applied to each HttpWebRequest in ExecuteRequestAsync, which gives 10 seconds per
        /// attempt.
        /// </summary>
        private const int DefaultTimeoutMS = 10000;

        /// <summary>
        /// AccountKey gates every request, and SessionID travels in each envelope. UserName,
        /// Password, LoginPin and the device fields are kept so that an expired session can be
        /// re-established without asking the user.
        /// </summary>
        public LoginInfo CurrentLoginInfo = new LoginInfo();

        public APITChannel(string apiURLRoot)
        {
            // The "/T" test is case-insensitive, but the "/" test is not. For example, "x/api" and
            // "x/api/" both become "x/api/t", while "x/api/T" and "x/api/t" are kept as they are.
            // A null root throws at ToUpper.
            if (apiURLRoot.ToUpper().EndsWith("/T"))
                this.APIURL = apiURLRoot;
            else if (apiURLRoot.EndsWith("/"))
                this.APIURL = apiURLRoot + "t";
            else
                this.APIURL = apiURLRoot + "/t";
        }

        public void ClearSession()
        {
            // Replaces the whole object, so the account key, session and stored credentials all
            // go. Any later call fails with "Account Key Missing" until LoginUserAsync sets the
            // key again.
            CurrentLoginInfo = new LoginInfo();
        }

        #region Generic request methods

        /// <summary>
        /// Runs every call through the same pipeline: request-type checks, body serialization, one
        /// diagnostics event, then a send/parse loop. The loop ends with a parsed result, a
        /// non-network error, a failed relogin or a user Cancel. Failures come back as APITResult
        /// values with Failed set; the outer catch turns any escaping exception into such a result.
        /// doNotDisplayWaitView and doNotRetry are per-call switches that callers in this class set
        /// differently.
        /// </summary>
        private async Task<APITResult<TResult>> ExecuteTRequest<TRequest, TResult>(string requestType, TRequest body, bool doNotDisplayWaitView = false, bool doNotRetry = false, Dictionary<string, string> additionalEventProperties = null, int timeoutOverrideMS = 0)
        {
            try
            {
                // Without an account key the envelope cannot be addressed, so even GetToken fails
                // here. LoginUserAsync sets the key before its first request.
                if (string.IsNullOrEmpty(CurrentLoginInfo.AccountKey))
                {
                    return new APITResult<TResult> { Failed = true, Message = "Account Key Missing" };
                }
                else if (requestType == "Logoff")
                {
                    if (string.IsNullOrEmpty(CurrentLoginInfo.SessionID))
                    {
                        // Logging off with no session is reported as a success without contacting
                        // the server.
                        return new APITResult<TResult> { Failed = false, Message = "No Current Session" };
                    }
                }
                else if (requestType != "GetToken" && requestType != "GetTokenAndLogin")
                {
                    //If no session ID has yet been established, make a request to the token endpoint to fetch one
                    var result = await GetSession(CurrentLoginInfo.AccountKey);
                    // GetSession only calls the server when SessionID is empty, and its GetToken
                    // request has retry disabled. A network problem while fetching a token
                    // therefore fails the call here instead of showing the Retry popup.
                    if (result.Failed)
                    {
                        // Only this exact message starts the forced sign-in flow; any other token
                        // failure is returned to the caller unchanged.
                        if (!string.IsNullOrEmpty(result.Message) && result.Message == ("Login failed."))
                        {
                            // The semaphore starts at zero, so the WaitAsync below suspends until
                            // the popup's single Login action releases it. Only after that tap
                            // does ReloginAsync run.
                            using (var relogWait = new System.Threading.SemaphoreSlim(0))
                            {
                                await SPOTApp.DisplayMessageAsync("Login failed", "You were signed out. Please login again.", new PopupAction[] { new PopupAction("Login", () =>
                                {
                                    relogWait.Release();
                                }) }, false);
                                await relogWait.WaitAsync();
                            }
                            await SPOTApp.ReloginAsync();
                        }
                        // The original request is not repeated after ReloginAsync. The caller
                        // still receives the token failure and must issue the call again.
                        return new APITResult<TResult> { Failed = true, Message = result.Message, Exception = result.Exception };
                    }
                }
                else
                {
                    //Messy, but for authentication requests, we'll always want to clear out the session for a fresh start
                    CurrentLoginInfo.SessionID = string.Empty;
                }
                // Stays empty when the request object is null (GetToken, GetStoreList,
                // GetUserSettings), which GetBase64String passes through as an empty Body field.
                string jsonBody = string.Empty;
                if (body != null)
                {
                    // DateTimeZoneHandling.Unspecified writes DateTime values without a zone or
                    // offset. The DateTime.Now stamps in the request classes therefore reach the
                    // server as local wall-clock times.
                    jsonBody = JsonConvert.SerializeObject(body, new JsonSerializerSettings { DateTimeZoneHandling = DateTimeZoneHandling.Unspecified });
                }
                // Logged once per call, before the loop, so retries and relogins do not add
                // events. For example, LookupInvoiceAsync records "APIT-SPOTTracLookupInvoice".
                SPOTApp.Diagnostics.TrackEvent("APIT-" + requestType, additionalEventProperties);

                // A wait view is requested either way; when the caller opts out, it is requested
                // with an empty message. The returned disposable lives until the loop exits, so it
                // spans every retry, relogin and popup.
                using (doNotDisplayWaitView ? await SPOTApp.DisplayModalWait(string.Empty) : await SPOTApp.DisplayModalWait("Connecting to Network..."))
                {
                    // Leaves only by return. A successful relogin or a tap on Retry goes round
                    // again, after the short delay at the bottom for the Retry case.
                    while (true)
                    {
                        // Every path through the try below either returns or sets this flag. It is
                        // therefore true whenever execution reaches the retry handling after the
                        // try.
                        bool timedOut = false;
                        try
                        {
                            // Rebuilt on every pass so that, after a relogin inside the loop, the
                            // new SessionID is sent with the repeated request. The body JSON is
                            // Base64-encoded so it travels as one opaque string field.
                            string json = JsonConvert.SerializeObject(new APITRequest()
                            {
                                RequestType = requestType,
                                AccountKey = CurrentLoginInfo.AccountKey,
                                Body = GetBase64String(jsonBody),
                                SessionID = CurrentLoginInfo.SessionID
                            });

                            // A GetTokenAndLogin body holds the username, password and PIN, so
                            // that request type is kept out of console output. Its response is
                            // still printed below.
                            if (requestType != "GetTokenAndLogin")
                            {
                                Console.WriteLine($"Request: {json}");
                                Console.WriteLine($"Request body: {jsonBody}");
                            }

                            // Returns the response text even for HTTP error statuses that carry a
                            // body, so server error results are parsed like normal replies.
                            var responseJson = await ExecuteRequestAsync(this.APIURL, "POST", json);

                            Console.WriteLine($"Response: {responseJson}");

                            //This is YUCK but it works!
                            if (!string.IsNullOrEmpty(responseJson) && responseJson == "Unable to load account.")
                            {
                                // The server answers an unknown account with this plain text
                                // rather than JSON, so it has to be matched before deserializing.
                                return new APITResult<TResult> { Failed = true, Message = "Account Not Recognized" };
                            }

                            APITResult<TResult> result = null;
                            try
                            {
                                result = JsonConvert.DeserializeObject<APITResult<TResult>>(responseJson);
                            }
                            catch (System.Exception ex)
                            {
                                // A reply that cannot be read as APITResult ends the call here,
                                // without retry or popup.
                                return new APITResult<TResult>() { Failed = true, Exception = ex, Message = "Return Value Not Recognized" };
                            }

                            // For Logoff, the parsed reply is ignored and the call is reported as
                            // sent.
                            if (requestType != "Logoff")
                            {
                                if (result.Failed)
                                {
                                    // An exact match on this message triggers a silent relogin
                                    // using the stored credentials, PIN and the app's device
                                    // details. The true argument suppresses a second wait view.
                                    if (!string.IsNullOrEmpty(result.Message) && result.Message == "Invalid or expired session")
                                    {   
                                        //If the client received a notification they they have been signed out(usually because another login occurred with the same user),
                                        //  re-establish the login session.
                                        var relogin = await LoginUserAsync(CurrentLoginInfo.AccountKey, CurrentLoginInfo.UserName, CurrentLoginInfo.Password, SPOTApp.DeviceKey, SPOTApp.DeviceDetails, true, CurrentLoginInfo.LoginPin);
                                        if (relogin.Failed)
                                        {
                                            // Same exact-text rule as the token path: only "Login
                                            // failed." forces the user through the sign-in popup
                                            // and ReloginAsync. Other relogin failures just
                                            // return.
                                            if (relogin.Message == ("Login failed."))
                                            {
                                                using (var relogWait = new System.Threading.SemaphoreSlim(0))
                                                {
                                                    await SPOTApp.DisplayMessageAsync("Login failed", "You were signed out. Please login again.", new PopupAction[] { new PopupAction("Login", () =>
                                                    {
                                                        relogWait.Release();
                                                    }) }, false);
                                                    await relogWait.WaitAsync();
                                                }
                                                await SPOTApp.ReloginAsync();
                                            }
                                            return new APITResult<TResult> { Failed = true, Message = relogin.Message, Exception = relogin.Exception };
                                        }
                                        else
                                        {
                                            //Logged back in; issue the original request again
                                            continue;
                                        }
                                    }
                                    else
                                    {
                                        // Other server-reported failures are wrapped in a new
                                        // Exception carrying the server text, so callers that look
                                        // only at Exception still see why it failed.
                                        return new APITResult<TResult> { Failed = true, Message = result.Message, Exception = new Exception(result.Message) };
                                    }
                                }

                                // ReturnObject arrives as an untyped JSON value. Serializing it
                                // and deserializing it again as TResult produces the typed
                                // ResultObject, so a server list of objects becomes, for example,
                                // List<StoreRouteInfo>. When ReturnObject is null, nothing is
                                // converted.
                                if (!result.Failed && result.ReturnObject != null)
                                {
                                    var converted = JsonConvert.SerializeObject(result.ReturnObject);
                                    result.ResultObject = JsonConvert.DeserializeObject<TResult>(converted);
                                }
                                return result;
                            }
                            else
                            {
                                return new APITResult<TResult> { Failed = false, Message = "Logoff Command Sent" };
                            }
                        }
                        catch (TimeoutException)
                        {
                            //The request timed out; treat it like a network failure
                            timedOut = true;
                        }
                        catch (HttpRequestException)
                        {
                            //Treat network failures like a timeout
                            timedOut = true;
                        }
                        catch (TaskCanceledException)
                        {
                            //Treat a request cancel as a timeout
                            timedOut = true;
                        }
                        catch (System.Exception ex)
                        {
                            // Exceptions other than the three network-style ones are returned with
                            // their message and are never retried.
                            return new APITResult<TResult> { Failed = true, Exception = ex, Message = ex.Message };
                        }
                        // Reached only after a network-style failure. In this class, GetSession,
                        // GetRouteList, GetStoreList and Logoff pass doNotRetry true, so they fail
                        // at once instead of prompting.
                        if (doNotRetry) return new APITResult<TResult> { Failed = true, Message = "Request timed out but retry is disabled" };

                        if (timedOut)
                        {
                            //A Network Communication error occured.  Popup and prompt the user to retry or cancel the request.
                            using (var retryWait = new System.Threading.SemaphoreSlim(0))
                            {
                                //Flag set in the closures for the 'Retry' and 'Cancel' actions below.
                                bool cancel = false;
                                SPOTApp.PlaySound(Sounds.ScanBad);
                                // Both actions set cancel before releasing the semaphore. The wait
                                // below therefore resumes after either tap, and cancel tells which
                                // one was chosen. Nothing else releases it, so the call waits on
                                // the user indefinitely.
                                await SPOTApp.DisplayMessageAsync("Request Timed Out", "The request timed out. What would you like to do?",
                                    new PopupAction[]
                                    {
                                        new PopupAction("Retry", () =>
                                        {
                                            cancel = false;
                                            retryWait.Release();
                                        }),
                                        new PopupAction("Cancel", () =>
                                        {
                                            cancel = true;
                                            retryWait.Release();
                                        })
                                    }, false
                                );
                                await retryWait.WaitAsync();
                                // Cancelled is set alongside Failed, so callers can tell a user
                                // abort from a server or network failure.
                                if (cancel)
                                {
                                    //Return the 'Canceled' result to the user so that they can choose how to proceed
                                    return new APITResult<TResult> { Failed = true, Cancelled = true, Message = "Request Cancelled" };
                                }
                            }
                        }

                        //Add a small break before issuing the original request again
                        await Task.Delay(100);
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Catches exceptions raised outside the inner try, for example from GetSession,
                // the diagnostics call or the wait view. These results carry no Message.
                return new APITResult<TResult> { Failed = true, Exception = ex };
            }
        }

        /// <summary>
        /// Makes one HTTP exchange and returns the decompressed body as a string. Only status 200
        /// counts as a normal reply. An error status with a readable body also returns that body,
        /// so ExecuteTRequest can parse the server's failure result.
        /// </summary>
        private async Task<string> ExecuteRequestAsync(string apiUrl, string method, string body)
        {
            try
            {
                var request = (HttpWebRequest)WebRequest.Create(apiUrl);
                request.Method = method;
                request.ContentType = "application/json";
                // Because gzip and deflate are advertised, the reply may arrive compressed;
                // ResponseBody unwraps it according to the Content-Encoding header.
                request.Headers.Add(HttpRequestHeader.AcceptEncoding, "gzip, deflate");
                request.Timeout = DefaultTimeoutMS;
                request.KeepAlive = true;

                // With an empty body no request stream is opened. ExecuteTRequest always passes a
                // serialized envelope, so it always writes one.
                if (!string.IsNullOrEmpty(body))
                {
                    var bodyData = Encoding.UTF8.GetBytes(body);

                    using (var bodyStream = await request.GetRequestStreamAsync())
                    {
                        await bodyStream.WriteAsync(bodyData, 0, bodyData.Length);
                        bodyStream.Close();
                    }
                }

                // HttpWebRequest throws WebException for error statuses, which are handled in the
                // catch below. The status check inside therefore rejects only other non-200
                // replies that do not throw.
                using (var httpResponse = (HttpWebResponse)await request.GetResponseAsync())
                {
                    if (httpResponse.StatusCode != HttpStatusCode.OK)
                    {
                        throw new Exception(string.Format(
                        "Error fetching data. Status code: {0}", httpResponse.StatusCode));
                    }

                    using (var stream = ResponseBody(httpResponse))
                    {
                        using (var reader = new StreamReader(stream))
                        using (var json = new JsonTextReader(reader))
                        {
                            // StreamReader defaults to UTF-8 with byte-order-mark detection, and
                            // the whole decompressed body is read into one string.
                            return await reader.ReadToEndAsync();
                        }
                    }
                }
            }
            catch (WebException ex)
            {
                // ProtocolError means the server answered with an error status. Its body is
                // decompressed and returned like a normal response, so a JSON failure result from
                // the server is still parsed upstream.
                if (ex.Status == WebExceptionStatus.ProtocolError 
                    && ex.Response != null)
                {
                    // Even with error status codes, we still might 
                    // want to read the response.
                    try
                    {
                        var errorResponse = (HttpWebResponse)ex.Response;

                        using (var reader = new StreamReader(ResponseBody(errorResponse)))
                        {
                            return reader.ReadToEnd();
                        }
                    }
                    catch
                    {
                        // There was a problem retrieving the error 
                        // response, so nothing to do about the original 
                        // problem.
                    }
                }

                // Timeouts, connection failures and unreadable error bodies propagate to
                // ExecuteTRequest as a WebException.
                throw ex;
            }
        }

        // The response's body, decompressed as its encoding says (the request accepts gzip and deflate).
        private static Stream ResponseBody(HttpWebResponse response)
        {
            Stream stream = response.GetResponseStream();
            // Matched case-insensitively and by substring, with gzip checked first. For example,
            // "GZIP" selects GZipStream. A missing header or any other encoding returns the raw
            // stream unchanged.
            if (response.ContentEncoding != null)
            {
                if (response.ContentEncoding.ToLower().Contains("gzip"))
                    stream = new GZipStream(stream, CompressionMode.Decompress);
                else if (response.ContentEncoding.ToLower().Contains("deflate"))
                    stream = new DeflateStream(stream, CompressionMode.Decompress);
            }
            return stream;
        }

        /// <summary>
        /// Null and empty both return an empty string, which also keeps null away from
        /// Encoding.GetBytes. Other text is UTF-8 encoded and then Base64-encoded; for example,
        /// "{}" becomes "e30=".
        /// </summary>
        private string GetBase64String(string value)
        {
            if (string.IsNullOrEmpty(value))
                return string.Empty;
            else
                return Convert.ToBase64String(Encoding.UTF8.GetBytes(value));
        }

        #endregion

        #region Bag methods

        public class AssignBagRequest
        {
            public Guid ClientAccountID;
            public Guid SPUserID;
            public string BagLexicalKey;
            public DateTime ActionDateTime;
        }

        public class AssignBagResult
        {
            public Guid? ClientAccountBagAssignmentID;
            public string Details;
        }

        /// <summary>
        /// ActionDateTime is the device's local time at the moment of the call. The wait view is
        /// suppressed, and timeouts still prompt for Retry.
        /// </summary>
        public async Task<APITResult<AssignBagResult>> AssignBag(Guid clientAccountID, Guid spUserID, string bagLexicalKey)
        {
            try
            {
                return await ExecuteTRequest<AssignBagRequest, AssignBagResult>("SPOTTracAssignBag", new AssignBagRequest
                {
                    ClientAccountID = clientAccountID,
                    SPUserID = spUserID,
                    ActionDateTime = DateTime.Now,
                    BagLexicalKey = bagLexicalKey
                }, true);
            }
            catch (Exception ex)
            {
                return new APITResult<AssignBagResult> { Failed = true, Exception = ex, Message = ex.Message };
            }
        }

        #endregion

        #region GetHSLInfo methods

        public class GetHSLInfoRequest
        {
            public string HSL;
        }

        public class GetHSLInfoResult
        {
            public Guid ClientAccountID, InstanceID;

            public string ClientAccountName;
            public string HSLKey, PriceTableName, DepartmentGroupName, DepartmentName, CategoryName, ItemName;

            public string LastInvoiceKey;
            public Guid LastInvoiceID;

            public string LastInvoiceStatus;
            public Int32 LastInvoiceInternalStatus;
            public bool LastInvoiceVoided;

            public DateTime? LastInvoicePromisedDate;
            public DateTime? LastInvoiceSoldDate;

            public bool IsTemporary;

            /// <summary>
            /// Starts as an empty dictionary, so it stays non-null when the server's reply has no
            /// Detail property at all.
            /// </summary>
            public Dictionary<string, List<string>> Detail = new Dictionary<string, List<string>>();
        }

        /// <summary>
        /// The item tracking key is sent as the HSL field. The wait view is suppressed and timeouts
        /// prompt for Retry.
        /// </summary>
        public async Task<APITResult<GetHSLInfoResult>> GetHSLInfo(string itemTrackingKey)
        {
            try
            {
                return await ExecuteTRequest<GetHSLInfoRequest, GetHSLInfoResult>("SPOTTracGetHSLInfo", new GetHSLInfoRequest
                {
                    HSL = itemTrackingKey
                }, true);
            }
            catch (Exception ex)
            {
                return new APITResult<GetHSLInfoResult> { Failed = true, Exception = ex, Message = ex.Message };
            }
        }

        #endregion

        #region GetOtherInvoices

        public class GetOtherInvoicesRequest
        {
            public string InvoiceKey;
            public Guid? SPAccountNodeID;
            public Guid StepID;
        }

        public class InvoiceLocationInfo
        {
            public string InvoiceKey;
            public string RackLocation;
        }

        public async Task<APITResult<List<InvoiceLocationInfo>>> GetOtherInvoices(string invoiceKey, Guid? spAccountNodeID, Guid stepID)
        {
            try
            {
                var request = new GetOtherInvoicesRequest
                {
                    InvoiceKey = invoiceKey,
                    SPAccountNodeID = null,
                    StepID = stepID
                };
                // SPAccountNodeID stays null unless a value is supplied, so the server receives
                // null for "no store".
                if (spAccountNodeID.HasValue) request.SPAccountNodeID = spAccountNodeID.Value;

                var result = await ExecuteTRequest<GetOtherInvoicesRequest, List<InvoiceLocationInfo>>("SPOTTracGetOtherInvoices", request, true);
                // Prefixes the message and keeps the other fields, including Cancelled. For
                // example, a cancelled call returns "GetOtherInvoices api error: Request
                // Cancelled".
                if (result.Failed)
                {
                    result.Message = $"GetOtherInvoices api error: {result.Message}";
                }
                return result;
            }
            catch (Exception ex)
            {
                return new APITResult<List<InvoiceLocationInfo>> { Failed = true, Exception = ex, Message = $"GetOtherInvoices error: {ex.Message}" };
            }
        }

        #endregion

        #region GetPickupList methods

        public class GetRouteListRequest
        {
            /// <summary>
            /// The InstanceID of the current store
            /// </summary>
            public Guid SPAccountNodeID { get; set; }
        }

        public class StoreRouteInfo
        {
            public Guid InstanceID { get; set; }
            public string RouteName { get; set; }
        }

        /// <summary>
        /// Under CacheFirstThenAPI, a successful read of "RouteList" is returned with FromCache set
        /// and no request. Any database exception is swallowed, and the call falls through to the
        /// API. A successful API call writes the list back under CacheFirstThenAPI or APIThenCache;
        /// APINoCache leaves the cache untouched. One "RouteList" entry is shared by every
        /// spAccountNodeID.
        /// </summary>
        public async Task<APITResult<List<StoreRouteInfo>>> GetRouteList(Guid spAccountNodeID, CachePolicy CachePolicy = CachePolicy.APIThenCache, bool doNotDisplayWaitView = false)
        {
            try
            {
                try
                {
                    if (CachePolicy == CachePolicy.CacheFirstThenAPI)
                    {
                        var cachedRoutes = SPOTApp.DB.GetValue<List<StoreRouteInfo>>("RouteList");

                        if (cachedRoutes.Status == DBTransactionResultType.Success)
                        {
                            return new APITResult<List<StoreRouteInfo>> { Failed = false, FromCache = true, ResultObject = cachedRoutes.Result };
                        }
                    }
                }
                catch
                {
                    //The problem with databases is that they change.  If we get a result, that's great.  If not, try to repopulate if possible
                }

                var request = new GetRouteListRequest { SPAccountNodeID = spAccountNodeID };
                Dictionary<string, string> additionalEventProperties = null;
                // Retry is disabled here, so a network failure returns immediately instead of
                // showing the Retry/Cancel popup.
                var result = await ExecuteTRequest<GetRouteListRequest, List<StoreRouteInfo>>("SPOTTracGetRouteList", request, doNotDisplayWaitView, true, additionalEventProperties);
                if (!result.Failed && ((CachePolicy == CachePolicy.CacheFirstThenAPI) || (CachePolicy == CachePolicy.APIThenCache)))
                {
                    //Cache the results for later if desired
                    await SPOTApp.DB.SetValueAsync("RouteList", result.ResultObject);
                }
                return result;
            }
            catch (Exception ex)
            {
                return new APITResult<List<StoreRouteInfo>> { Failed = true, Exception = ex };
            }
        }

        public void ClearRouteListCache()
        {
            // The value is cleared only when a read of it succeeds. A failing read skips the
            // clear, and any exception propagates to the caller.
            if (SPOTApp.DB.GetValue("RouteList").Status == DBTransactionResultType.Success)
                SPOTApp.DB.ClearValue("RouteList");
        }

        #endregion

        #region GetToken method

        /// <summary>
        /// Used to retrieve a token to be able to make requests
        /// </summary>
        public class GetTokenRequest
        {
            /*Empty!*/
        }

        public class GetTokenResult
        {
            public string SessionID;
        }

        /// <summary>
        /// Returns the held SessionID without a request unless it is empty or forceNew is set.
        /// Otherwise it fetches a token and stores the new SessionID only on success.
        /// ExecuteTRequest calls this before every non-authentication request, so it is usually the
        /// cheap branch.
        /// </summary>
        public async Task<APITResult<GetTokenResult>> GetSession(string accountKey, bool forceNew = false, bool doNotDisplayWaitView = false)
        {
            if (string.IsNullOrEmpty(CurrentLoginInfo.SessionID) || forceNew)
            {
                // Cleared before the request, so a failed GetToken leaves SessionID empty and the
                // next call tries for a new token again.
                CurrentLoginInfo.SessionID = string.Empty;

                // GetTokenResult doubles as the request type only as a placeholder. The body is
                // null, so the envelope's Body is empty, and retry is disabled.
                var result = await ExecuteTRequest<GetTokenResult, GetTokenResult>("GetToken", null,doNotDisplayWaitView, true);
                if (!result.Failed)
                {
                    CurrentLoginInfo.SessionID = result.ResultObject.SessionID;
                }
                return result;
            }
            // The existing session is reported as a success with Message "Using existing id",
            // without contacting the server.
            return new APITResult<GetTokenResult> { Failed = false, Message = "Using existing id", ResultObject = new GetTokenResult { SessionID = CurrentLoginInfo.SessionID } };
        }

        #endregion

        #region GetStoreList method

        public class GetStoreListRequest
        {
            /*Empty!*/
        }

        /// <summary>
        /// Follows the same cache rules as GetRouteList, with one difference: the database read is
        /// not inside its own try. A database exception under CacheFirstThenAPI therefore fails the
        /// whole call through the outer catch instead of falling through to the API.
        /// </summary>
        public async Task<APITResult<List<StoreInfo>>> GetStoreList(CachePolicy CachePolicy = CachePolicy.APIThenCache, bool doNotDisplayWaitView = false)
        {
            try
            {
                if (CachePolicy == CachePolicy.CacheFirstThenAPI)
                {
                    var cachedStores = SPOTApp.DB.GetValue<List<StoreInfo>>("StoreList");

                    if (cachedStores.Status == DBTransactionResultType.Success)
                    {
                        return new APITResult<List<StoreInfo>> { Failed = false, FromCache = true, ResultObject = cachedStores.Result };
                    }
                }

                // The request body is null because the list is determined from the session and
                // account in the envelope. Retry is disabled.
                var result = await ExecuteTRequest<GetStoreListRequest, List<StoreInfo>>("SPOTTracGetStoreList", null, doNotDisplayWaitView, true);
                if (!result.Failed && ((CachePolicy == CachePolicy.CacheFirstThenAPI) || (CachePolicy == CachePolicy.APIThenCache)))
                {
                    //Cache the results for later if desired
                    await SPOTApp.DB.SetValueAsync("StoreList", result.ResultObject);
                }
                return result;
            }
            catch (Exception ex)
            {
                return new APITResult<List<StoreInfo>> { Failed = true, Exception = ex };
            }
        }

        public void ClearStoreListCache()
        {
            try
            {
                // Any failure while reading or clearing is swallowed, so this never throws.
                if (SPOTApp.DB.GetValue("StoreList").Status == DBTransactionResultType.Success)
                    SPOTApp.DB.ClearValue("StoreList");
            }
            catch 
            { 
                //Any failure to clear the cache is irrelevant
            }
        }

        /// <summary>
        /// Always asks the API first (APIThenCache), so a success refreshes the cached "StoreList".
        /// When a store is remembered in SessionAutoRenewSPAccountNodeID, it then reloads that
        /// store's settings and picks the same store from the fresh list. useExistingWaitView is
        /// passed on as doNotDisplayWaitView.
        /// </summary>
        public async Task<APITResult<bool>> LoadStores(bool useExistingWaitView = false)
        {
            var storeresult = await GetStoreList(CachePolicy.APIThenCache, useExistingWaitView);
            if (storeresult.Failed)
            {
                //We didn't get a successful reponse from the API, so remove the StoreList cache and stop the login process.
                SPOTApp.DB.ClearValue("StoreList");	//Don't see any reason to fire this off asynchronously and wait, especially considering we're in a situation that's alrready failing!
                // A substring match on the server's message, so any failure text containing "not
                // licensed" yields the license message. Any other failure yields the connection
                // message.
                if (storeresult.Message.Contains("not licensed"))
                {
                    return new APITResult<bool> { ResultObject = false, Failed = true, Message = $"This device no longer has a valid license." };
                }
                else
                {
                    return new APITResult<bool> { ResultObject = false, Failed = true, Message = $"Connect Mobile could not load the store list. Please check your Internet connection." };
                }
            }
            if (SPOTApp.SessionAutoRenewSPAccountNodeID.HasValue)
            {
                //Grab the current store/client's settings(ignore any cached results, which will be stale if the list of stores had to be reloaded)
                var result = await SPOTApp.APIT.GetStoreSettings(SPOTApp.SessionAutoRenewSPAccountNodeID.Value, CachePolicy.APINoCache);
                if (!result.Failed)
                {
                    // CurrentStore is assigned before the null check. If the remembered store is
                    // missing from the new list, CurrentStore is left null and
                    // CurrentStoreSettings keeps its old value.
                    SPOTApp.CurrentStore = storeresult.ResultObject.FirstOrDefault(s => s.InstanceID == SPOTApp.SessionAutoRenewSPAccountNodeID.Value);
                    if (SPOTApp.CurrentStore == null)
                    {
                        return new APITResult<bool> { ResultObject = false, Failed = true, Message = $"Connect Mobile could not load the current store settings. Please check your Internet connection." };
                    }
                    SPOTApp.CurrentStoreSettings = result.ResultObject;
                }
                else
                {
                    return new APITResult<bool> { ResultObject = false, Failed = true, Message = $"Connect Mobile could not load the current store settings. Please check your Internet connection and log back in." };
                }
            }
            // Failed is not set here, and Message stays unset on success.
            return new APITResult<bool> { ResultObject = true };
        }

        #endregion

        #region GetStoreSettings method

        public class GetStoreSettingsRequest
        {
            /// <summary>
            /// The InstanceID of the current store
            /// </summary>
            public Guid SPAccountNodeID { get; set; }
        }

        /// <summary>
        /// Defaults to APINoCache, so unless a caller asks for caching this always calls the API.
        /// One "StoreSettings" entry is shared by every spAccountNodeID. The wait view is
        /// suppressed, and retry stays enabled.
        /// </summary>
        public async Task<APITResult<StoreSettings>> GetStoreSettings(Guid spAccountNodeID, CachePolicy CachePolicy = CachePolicy.APINoCache)
        {
            try
            {
                try
                {
                    if (CachePolicy == CachePolicy.CacheFirstThenAPI)
                    {
                        var cachedSettings = SPOTApp.DB.GetValue<StoreSettings>("StoreSettings");

                        if (cachedSettings.Status == DBTransactionResultType.Success)
                        {
                            return new APITResult<StoreSettings> { Failed = false, FromCache = true, ResultObject = cachedSettings.Result };
                        }
                    }
                }
                catch 
                {
                    //The problem with databases is that they change.  If we get a result, that's great.  If not, repopulate
                }

                var result = await ExecuteTRequest<GetStoreSettingsRequest, StoreSettings>("SPOTTracGetSettings", 
                    new GetStoreSettingsRequest { SPAccountNodeID = spAccountNodeID }, true, false);
                if (!result.Failed && ((CachePolicy == CachePolicy.CacheFirstThenAPI) || (CachePolicy == CachePolicy.APIThenCache)))
                {
                    //Cache the results for later if desired
                    await SPOTApp.DB.SetValueAsync("StoreSettings", result.ResultObject);
                }
                return result;
            }
            catch (Exception ex)
            {
                return new APITResult<StoreSettings> { Failed = true, Exception = ex };
            }
        }

        #endregion

        #region GetUserSettings method

        public class GetUserSettingsRequest
        {
            /*Empty!*/
        }

        /// <summary>
        /// Defaults to CacheFirstThenAPI. Both a cache hit and a successful API reply also become
        /// SPOTApp.CurrentUserSettings. userId is not sent in the request, because the body is
        /// null.
        /// </summary>
        public async Task<APITResult<UserSettings>> GetUserSettings(Guid userId, CachePolicy CachePolicy = CachePolicy.CacheFirstThenAPI, bool doNotDisplayWaitView = false)
        {
            try
            {
                try
                {
                    if (CachePolicy == CachePolicy.CacheFirstThenAPI)
                    {
                        var cachedSettings = SPOTApp.DB.GetValue<UserSettings>("UserSettings");

                        // A cached record is used only when it belongs to the requested user. A
                        // different UserID falls through to the API.
                        if (cachedSettings.Status == DBTransactionResultType.Success && cachedSettings.Result.UserID == userId)
                        {
                            SPOTApp.CurrentUserSettings = cachedSettings.Result;
                            return new APITResult<UserSettings> { Failed = false, FromCache = true, ResultObject = cachedSettings.Result };
                        }
                    }
                }
                catch
                {
                    //The problem with databases is that they change.  If we get a result, that's great.  If not, repopulate
                }

                var result = await ExecuteTRequest<GetUserSettingsRequest, UserSettings>("GetUserSettings", null, doNotDisplayWaitView);
                if (!result.Failed)
                {
                    // The ID is stamped on the server's result so that the cached copy can pass
                    // the UserID check above on a later call.
                    result.ResultObject.UserID = userId;

                    if((CachePolicy == CachePolicy.CacheFirstThenAPI) || (CachePolicy == CachePolicy.APIThenCache))
                    {
                        //Cache the results for later if desired
                        await SPOTApp.DB.SetValueAsync("UserSettings", result.ResultObject);
                    }
                    SPOTApp.CurrentUserSettings = result.ResultObject;
                }
                return result;
            }
            catch (Exception ex)
            {
                return new APITResult<UserSettings> { Failed = true, Exception = ex };
            }
        }

        #endregion

        #region InsertInventoryScan methods

        public class InsertInventoryScanRequest
        {
            public string InvoiceKey;
            public DateTime ScanDateTime;
            public Guid SPAccountNodeID;
            public string Location;
        }

        public class InsertInventoryScanResult
        {
            //Empty
        }

        public async Task<APITResult<InsertInventoryScanResult>> InsertInventoryScan(string invoiceKey, string location)
        {
            try
            {
                var request = new InsertInventoryScanRequest();
                request.InvoiceKey = invoiceKey;
                // Requires SPOTApp.CurrentStore to be set, normally by LoadStores. If it is null,
                // the NullReferenceException is caught below and returned as a failed result.
                request.SPAccountNodeID = SPOTApp.CurrentStore.InstanceID;
                request.ScanDateTime = DateTime.Now;
                request.Location = location;

                // The wait view is suppressed and timeouts prompt for Retry. The empty result type
                // only carries success or failure.
                return await ExecuteTRequest<InsertInventoryScanRequest, InsertInventoryScanResult>("SPOTTracInsertInventoryScan", request, true);
            }
            catch (Exception ex)
            {
                return new APITResult<InsertInventoryScanResult> { Failed = true, Exception = ex, Message = ex.Message };
            }
        }

        #endregion

        #region InsertPriceLaterScan methods

        public class InsertPriceLaterScanRequest
        {
            public DateTime ScanDateTime;
            public Guid InvoiceItemID;
            public decimal Price;
        }

        public class InsertPriceLaterScanResult
        {
            //Empty
        }

        /// <summary>
        /// Sends the item ID, the price and a local DateTime.Now stamp. No store is included, and
        /// timeouts prompt for Retry.
        /// </summary>
        public async Task<APITResult<InsertPriceLaterScanResult>> InsertPriceLaterScan(Guid invoiceItemID, decimal price)
        {
            try
            {
                var request = new InsertPriceLaterScanRequest();
                request.InvoiceItemID = invoiceItemID;
                request.ScanDateTime = DateTime.Now;
                request.Price = price;

                return await ExecuteTRequest<InsertPriceLaterScanRequest, InsertPriceLaterScanResult>("SPOTTracInsertPriceLaterScan", request, true);
            }
            catch (Exception ex)
            {
                return new APITResult<InsertPriceLaterScanResult> { Failed = true, Exception = ex, Message = ex.Message };
            }
        }

        #endregion

        #region LoginUser method

        public class LoginUserRequest
        {
            public string Username { get; set; }
            public string Password { get; set; }
            public string DeviceKey { get; set; }
            public string DeviceInfo { get; set; }
            public int LicensingID { get; set; }
            /// <summary>
            /// The PIN to use after logging in
            /// </summary>
            public string SecondaryLoginPIN { get; set; } = string.Empty;
        }

        /// <summary>
        /// An empty loginPin wipes all session state first. A non-empty PIN keeps the existing
        /// LoginInfo, although ExecuteTRequest still clears SessionID for GetTokenAndLogin. During
        /// an automatic relogin with no PIN, the stored credentials are wiped too and written back
        /// only if this login succeeds.
        /// </summary>
        public async Task<APITResult<UserInfo>> LoginUserAsync(string accountKey, string userName, string password, string deviceKey, string deviceInfo, bool doNotDisplayWaitView = false, string loginPin = "")
        {
            //if the login pin is blank, make no assumptions
            // and send the original repeated login payload
            if (string.IsNullOrEmpty(loginPin))
            {
                //Clear any session info
                ClearSession();
            }
            // Must be set before the request, because ExecuteTRequest rejects any call made
            // without an account key.
            CurrentLoginInfo.AccountKey = accountKey;

            // Sent as a GetTokenAndLogin request, which skips GetSession and starts with an empty
            // SessionID.
            var request = new LoginUserRequest()
            {
                Username = userName,
                Password = password,
                DeviceKey = deviceKey,
                DeviceInfo = deviceInfo,
                SecondaryLoginPIN = loginPin,
                LicensingID = 1
            };

            var result = await ExecuteTRequest<LoginUserRequest, UserInfo>("GetTokenAndLogin", request, doNotDisplayWaitView);
            // Credentials are stored only on success, so a failed attempt leaves CurrentLoginInfo
            // without UserName, Password or SessionID.
            if (!result.Failed)
            {
                //Relevant for reloading
                CurrentLoginInfo.UserName = userName;
                CurrentLoginInfo.Password = password;
                CurrentLoginInfo.LoginPin = loginPin;
                CurrentLoginInfo.SessionID = result.ResultObject.SessionID;
                CurrentLoginInfo.DeviceKey = deviceKey;
                CurrentLoginInfo.DeviceInfo = deviceInfo;

                // The whole CurrentLoginInfo is persisted, including the password and PIN, and
                // SessionID comes from the login reply itself.
                await SPOTApp.DB.SetValueAsync("LastLoginInfo", CurrentLoginInfo);
                SPOTApp.CurrentUserInfo = result.ResultObject;
            }

            return result;
        }
        #endregion

        #region Logoff method

        public class LogoffResult
        {
            /*Empty!*/
        }

        public class LogoffRequest
        {
            /*Empty!*/
        }

        /// <summary>
        /// The wait view is shown, and retry is disabled so a network failure returns at once.
        /// CurrentLoginInfo is not cleared, so SessionID and the credentials remain in memory.
        /// </summary>
        public async Task<APITResult<LogoffResult>> Logoff()
        {
            try
            {
                LogoffRequest request = new LogoffRequest();
                return await ExecuteTRequest<LogoffRequest, LogoffResult>("Logoff", request, false, true);
            }
            catch (Exception ex)
            {
                return new APITResult<LogoffResult> { Failed = true, Exception = ex };
            }
        }

        #endregion

        #region LookupCustomerByLexicalKey methods

        public class LookupCustomerByLexicalKeyRequest
        {
            public string LexicalKey;
        }

        public class LookupCustomerResult
        {
            public bool Found;
            public Guid InstanceID;
            public Guid SPAccountNodeID;
            public string Name;
            public string Phone;
        }

        /// <summary>
        /// Found in the result reports whether the server matched the key; the call itself succeeds
        /// either way.
        /// </summary>
        public async Task<APITResult<LookupCustomerResult>> LookupCustomerByLexicalKey(string lexicalKey)
        {
            try
            {
                return await ExecuteTRequest<LookupCustomerByLexicalKeyRequest, LookupCustomerResult>("SPOTTracLookupCustomerByLexicalKey", new LookupCustomerByLexicalKeyRequest
                {
                    LexicalKey = lexicalKey
                }, true);
            }
            catch (Exception ex)
            {
                return new APITResult<LookupCustomerResult> { Failed = true, Exception = ex, Message = ex.Message };
            }
        }

        #endregion

        #region LookupInvoice methods
        public class LookupInvoiceRequest
        {
            public string InvoiceKey;
        }

        public class LookupInvoiceResult
        {
            public bool Found;
            public Guid InstanceID;
            public Guid SPAccountNodeID;
            public string InvoiceKey;
            public string ProductionStatusName;
            public Int32 InternalStatusID;
            public Guid ClientAccountID;
            public string ClientAccountName;
            public string ClientAccountPhone;
            public decimal Price;
            public decimal Balance;
            public bool Voided;
        }

        /// <summary>
        /// The wait view is suppressed and timeouts prompt for Retry. Whether the invoice exists is
        /// reported through Found, not through Failed.
        /// </summary>
        public async Task<APITResult<LookupInvoiceResult>> LookupInvoiceAsync(string invoiceKey)
        {
            try
            {
                return await ExecuteTRequest<LookupInvoiceRequest, LookupInvoiceResult>("SPOTTracLookupInvoice", new LookupInvoiceRequest
                {
                    InvoiceKey = invoiceKey
                }, true);
            }
            catch (Exception ex)
            {
                return new APITResult<LookupInvoiceResult> { Failed = true, Exception = ex, Message = ex.Message};
            }
        }
        #endregion

        #region LookupInvoiceHistory methods
        public class LookupInvoiceHistoryItem
        {
            public DateTime EntryDateTime;
            public Int32 InternalStatusID;
            public Guid ProductionStatusID;
            public string ProductionStatusName;
            public string RackLocation;
            public string UserInitials;
            public string WorkstationName;
        }

        public class LookupInvoiceHistoryResult
        {
            public Guid SPAccountNodeID;
            public Guid InvoiceID;
            public string InvoiceKey;
            public Int32 CurrentStatusID;
            public List<LookupInvoiceHistoryItem> Items;
        }

        /// <summary>
        /// Reuses LookupInvoiceRequest, since the history lookup also needs only the invoice key.
        /// </summary>
        public async Task<APITResult<LookupInvoiceHistoryResult>> LookupInvoiceHistoryAsync(string invoiceKey)
        {
            try
            {
                return await ExecuteTRequest<LookupInvoiceRequest, LookupInvoiceHistoryResult>("SPOTTracLookupInvoiceHistory", new LookupInvoiceRequest
                {
                    InvoiceKey = invoiceKey
                }, true);
            }
            catch (Exception ex)
            {
                return new APITResult<LookupInvoiceHistoryResult> { Failed = true, Exception = ex, Message = ex.Message };
            }
        }
        #endregion

        #region RegisterDeviceLicense method

        public class RegisterDeviceLicenseRequest
        {
            /// <summary>
            /// RegisterDeviceLicense never sets this field, so it is sent as null.
            /// </summary>
            public string RegisteredDeviceID;
            public string LicenseType;
            public string Activity;
        }

        public class RegisterDeviceLicenseResult
        {
            /*Empty!*/
        }

        public async Task<APITResult<RegisterDeviceLicenseResult>> RegisterDeviceLicense(string licenseType, string activity)
        {
            try
            {
                RegisterDeviceLicenseRequest request = new RegisterDeviceLicenseRequest { LicenseType = licenseType, Activity = activity };
                // Uses the ExecuteTRequest defaults, so the wait view is shown and timeouts prompt
                // for Retry.
                return await ExecuteTRequest<RegisterDeviceLicenseRequest, RegisterDeviceLicenseResult>("RegisterDeviceLicense", request);
            }
            catch (Exception ex)
            {
                return new APITResult<RegisterDeviceLicenseResult> { Failed = true, Exception = ex };
            }
        }

        #endregion

        #region RetrieveLicenseInfoAll method

        public class RetrieveLicenseInfoRequest
        {
            /// <summary>Override the default value of NULL to search for all licenses claimed for a specific service</summary>
            public string ServiceID;
        }

        public class LicenseInfo
        {
            public string LicenseType;
            public int MaximumQuantity;
            public int MaximumDurationDays;
            public int LicenseQuantity;
            public int AssignedQuantity;
            public int TotalClients;
            public string LicenseStatus;
        }

        public class LicenseText
        {
            public string LicenseType;
            public string Label;
            public string Text;
        }

        public class LicenseFeature
        {
            public string LicenseType;
            public string FeatureKey;
            /// <summary>
            /// The class has no parameterless constructor, so Json.NET builds instances through
            /// this one, matching its parameter names to the JSON property names.
            /// </summary>
            public LicenseFeature(string licenseType, string featureKey)
            {
                this.LicenseType = licenseType;
                this.FeatureKey = featureKey;
            }
        }

        public class LicenseInfoAll
        {
            public List<LicenseInfo> LicenseInfo;
            public List<LicenseText> LicenseText;
            public List<LicenseFeature> LicenseFeatures;

            /// <summary>
            /// All three lists start empty, so a reply that omits one still gives callers a list
            /// they can iterate.
            /// </summary>
            public LicenseInfoAll()
            {
                this.LicenseInfo = new List<LicenseInfo>();
                this.LicenseText = new List<LicenseText>();
                this.LicenseFeatures = new List<LicenseFeature>();
            }
        }

        public async Task<APITResult<LicenseInfoAll>> RetrieveLicenseInfoAll()
        {
            try
            {
                RetrieveLicenseInfoRequest request = new RetrieveLicenseInfoRequest();
                // ServiceID is left null.
                return await ExecuteTRequest<RetrieveLicenseInfoRequest, LicenseInfoAll>("RetrieveLicenseInfoAll", request);
            }
            catch (Exception ex)
            {
                return new APITResult<LicenseInfoAll> { Failed = true, Exception = ex };
            }
        }

        /// <summary>Holds an entry for text for a license type</summary>
        private class LicensingTextEntriesForType
        {
            /// <summary>Key is full path of text element, including leading slash.  Use '*' as a default slash all values _not_ matching an explicit key</summary>
            private Dictionary<string, string> Items;

            public LicensingTextEntriesForType()
            {
                this.Items = new Dictionary<string, string>();
            }

            /// <summary>
            /// An empty or null key is stored as "*", and a repeated key overwrites the earlier
            /// value. For example, Add("", "a") followed by Add(null, "b") leaves "*" mapped to
            /// "b".
            /// </summary>
            public void Add(string key, string value)
            {
                if (string.IsNullOrEmpty(key)) key = "*";
                if (this.Items.ContainsKey(key))
                {
                    this.Items[key] = value;
                }
                else
                {
                    this.Items.Add(key, value);
                }
            }

            //Null/empty default value is ok
            public string this[string key, string defaultValue]
            {
                get
                {
                    // An explicit key that is absent returns defaultValue directly; it does not
                    // fall back to the "*" entry. Only an empty or null key reads "*".
                    if (string.IsNullOrEmpty(key)) key = "*";
                    if (this.Items.ContainsKey(key))
                        return this.Items[key];
                    else return defaultValue;
                }
            }
        }

        public class LicensingTextElements
        {
            //Key is license type.  Use '*' as a default for any license type that does not explicitly match an item
            private Dictionary<string, LicensingTextEntriesForType> Items;

            /// <summary>
            /// Instances come only from ConvertFromList, which is the sole way to fill the table.
            /// </summary>
            private LicensingTextElements()
            {
                this.Items = new Dictionary<string, LicensingTextEntriesForType>();
            }

            /// <summary>
            /// An empty license type is stored under "*", and the per-type table is created on
            /// first use.
            /// </summary>
            private void Add(string licenseType, string key, string value)
            {
                if (string.IsNullOrEmpty(licenseType)) licenseType = "*";
                if (!this.Items.ContainsKey(licenseType))
                {
                    this.Items.Add(licenseType, new LicensingTextEntriesForType());
                }
                this.Items[licenseType].Add(key, value);
            }

            /// <summary>Retrieve a text element for a given license</summary>
            /// <param name="licenseType">License type entry to retrieve</param>
            /// <param name="key">Slash-separated "path" to the element (simulating XML).  Example:  "/welcome/title"</param>
            /// <param name="defaultValue">Value to return if element cannot be found</param>
            /// <returns></returns>
            public string ElementValue(string licenseType, string key, string defaultValue)
            {
                if (string.IsNullOrEmpty(licenseType)) licenseType = "*";
                // An unknown license type returns defaultValue and is not looked up under "*".
                if (this.Items.ContainsKey(licenseType))
                    return this.Items[licenseType][key, defaultValue];
                else return defaultValue;
            }

            /// <summary>Retrieve a list of items as an ObservableCollection.  Value is assumed to be a list of items separated by '~'</summary>
            /// <param name="licenseType">License type entry to retrieve</param>
            /// <param name="key">Slash-separated "path" to the element (simulating XML).  Example:  "/welcome/list"</param>
            /// <param name="defaultValue">Value to return if key cannot be found</param>
            /// <returns></returns>
            public System.Collections.ObjectModel.ObservableCollection<string> ElementPoints(string licenseType, string key, string defaultValue)
            {
                System.Collections.ObjectModel.ObservableCollection<string> items = new System.Collections.ObjectModel.ObservableCollection<string>();
                // A missing entry with a null default makes source null, and the Split call then
                // throws.
                string source = this.ElementValue(licenseType, key, defaultValue);
                // Split keeps empty items. For example, "a~~b" gives "a", "", "b", and an empty
                // string gives a single empty item.
                foreach (string s in source.Split('~'))
                {
                    items.Add(s);
                }
                return items;
            }

            /// <summary>
            /// Builds the lookup table from the server's flat list, with later duplicates of a
            /// license type and label replacing earlier ones. A null list throws at the foreach.
            /// </summary>
            public static LicensingTextElements ConvertFromList(List<LicenseText> elements)
            {
                LicensingTextElements result = new LicensingTextElements();
                foreach (LicenseText sourceInfo in elements)
                {
                    //Do a specialized decode here
                    var textToAdd = sourceInfo.Text;
                    if(!string.IsNullOrEmpty(textToAdd))
                    {
                        // The text arrives as Base64 of UTF-16 little-endian bytes, which is what
                        // Encoding.Unicode decodes. Null or empty text is stored as it is.
                        textToAdd = Encoding.Unicode.GetString(Convert.FromBase64String(textToAdd));
                    }
                    result.Add(sourceInfo.LicenseType, sourceInfo.Label, textToAdd);
                }
                return result;
            }
        }

        public class LicensedFeatures
        {
            //key is string containing license type.  value is dictionary, holding "true" for any known licensed feature key of string
            private Dictionary<string, Dictionary<string, bool>> Items;

            /// <summary>Creates an empty collection to hold registered features</summary>
            public LicensedFeatures()
            {
                this.Items = new Dictionary<string, Dictionary<string, bool>>();
            }

            /// <summary>
            /// Entries with an empty license type or key are ignored. Only true is ever stored, and
            /// a repeated key is a no-op.
            /// </summary>
            private void Add(string licenseType, string key)
            {
                if (!string.IsNullOrEmpty(licenseType) && !string.IsNullOrEmpty(key))
                {
                    if (!this.Items.ContainsKey(licenseType))
                        this.Items.Add(licenseType, new Dictionary<string, bool>());
                    Dictionary<string, bool> features = this.Items[licenseType];
                    if (!features.ContainsKey(key))
                        features.Add(key, true);
                }
            }

            /// <summary>
            /// Returns true only when the pair was added, because every stored value is true. The
            /// "-" license type returns true for any non-empty key, and any empty argument returns
            /// false.
            /// </summary>
            public bool FeatureIsEnabled(string licenseType, string key)
            {
                if (!string.IsNullOrEmpty(licenseType) && !string.IsNullOrEmpty(key))
                {
                    //Special override for admin '-' license type, which does whatever
                    if (licenseType == "-") return true;

                    if (this.Items.ContainsKey(licenseType))
                    {
                        Dictionary<string, bool> features = this.Items[licenseType];
                        if (features.ContainsKey(key))
                        {
                            return features[key];
                        }
                    }
                }
                return false;
            }

            /// <summary>Proper downcast/cast for an array as input</summary>
            /// <param name="features"></param>
            /// <returns></returns>
            public static LicensedFeatures ConvertFromList(List<LicenseFeature> features)
            {
                // Creates an empty table and adds each server entry in list order; a null list
                // throws at the foreach.
                LicensedFeatures result = new LicensedFeatures();
                foreach (LicenseFeature sourceInfo in features)
                {
                    result.Add(sourceInfo.LicenseType, sourceInfo.FeatureKey);
                }
                return result;
            }
        }

        public class LicenseCollectionByType
        {
            //Key is license type (for name, this.Items[i].LicenseType)
            private Dictionary<string, List<LicenseInfo>> Items;

            /// <summary>Creates an empty collection to hold license info objects, with indexing by type.</summary>
            public LicenseCollectionByType()
            {
                this.Items = new Dictionary<string, List<LicenseInfo>>();
            }

            /// <summary>
            /// Items with an empty LicenseType are dropped. Items of the same type are kept in
            /// arrival order, duplicates included.
            /// </summary>
            private void Add(LicenseInfo item)
            {
                if (!string.IsNullOrEmpty(item.LicenseType))
                {
                    if (!this.Items.ContainsKey(item.LicenseType))
                        this.Items.Add(item.LicenseType, new List<LicenseInfo>());
                    this.Items[item.LicenseType].Add(item);
                }
            }

            public List<LicenseInfo> this[string key]
            {
                get
                {
                    // A missing type returns a new empty list that is not stored, so adding to it
                    // does not change the collection. A null key throws at ContainsKey.
                    if (Items.ContainsKey(key))
                        return Items[key];
                    else return new List<LicenseInfo>();
                }
            }

            /// <summary>Returns a string array containing each distinct license ty pin the list</summary>
            public List<string> LicenseTypes
            {
                get
                {
                    // Returns a copy of the key list, so changing it does not affect the
                    // collection.
                    return Items.Keys.ToList();
                }
            }

            /// <summary>Proper downcast/cast for an array as input</summary>
            /// <param name="items"></param>
            /// <returns></returns>
            public static LicenseCollectionByType ConvertFromList(List<LicenseInfo> items)
            {
                // Groups the server's flat list by license type; a null list throws at the
                // foreach.
                LicenseCollectionByType result = new LicenseCollectionByType();
                foreach (LicenseInfo item in items)
                {
                    result.Add(item);
                }
                return result;
            }
        }

        #endregion

        #region SaveHSLImage methods

        public class SaveHSLImageRequest
        {
            public Guid ItemTrackingID;
            public Guid SPUserID;
            public DateTime PostedDateTime;
            public string ImageBase64;
            public string Comments;
        }

        public class SaveHSLImageResult
        {
            public Guid InstanceID;
        }

        /// <summary>
        /// The image is already Base64 text when it arrives here. It sits inside the request JSON,
        /// which ExecuteTRequest then Base64-encodes again as the envelope body.
        /// </summary>
        public async Task<APITResult<SaveHSLImageResult>> SaveHSLImage(Guid itemTrackingID, Guid spUserID, DateTime postedDateTime, string imageBase64, string comments)
        {
            try
            {
                var request = new SaveHSLImageRequest();
                request.ItemTrackingID = itemTrackingID;
                request.SPUserID = spUserID;
                request.PostedDateTime = postedDateTime;
                request.ImageBase64 = imageBase64;
                request.Comments = comments;

                return await ExecuteTRequest<SaveHSLImageRequest, SaveHSLImageResult>("SPOTTracSaveHSLImage", request, true);
            }
            catch (Exception ex)
            {
                return new APITResult<SaveHSLImageResult> { Failed = true, Exception = ex, Message = ex.Message };
            }
        }

        #endregion

        #region SaveToLicenseStore methods

        public class SaveToLicenseStoreRequest
        {
            public string ServiceID;
            public string LicenseType;
            public int Quantity;

            //Miscellaneous log text that may be supplied, for example the key for the user, or the saved store/device key
            public string Activity;
        }

        public class SaveToLicenseStoreResult
        {
            /*Empty!*/
        }

        public async Task<APITResult<SaveToLicenseStoreResult>> SaveToLicenseStore(string licenseType, int quantity, string activity)
        {
            try
            {
                // ServiceID is not set, so it is sent as null. The wait view is shown and timeouts
                // prompt for Retry.
                SaveToLicenseStoreRequest request = new SaveToLicenseStoreRequest { LicenseType = licenseType, Quantity = quantity, Activity = activity };
                return await ExecuteTRequest<SaveToLicenseStoreRequest, SaveToLicenseStoreResult>("SaveToLicenseStore", request);
            }
            catch (Exception ex)
            {
                return new APITResult<SaveToLicenseStoreResult> { Failed = true, Exception = ex };
            }
        }

        #endregion

        #region UpdateProductionStatus method

        public class UpdateProductionStatusRequest
        {
            public string InvoiceKey;
            public DateTime PersistenceDateTime;
            public Guid SPAccountNodeID;
            public Guid SPUserID;

            /// <summary>Not one of the basic five internal stauses set previously; would map '128 - In Process', '129 - Ready', '130 - Closed', etc.</summary>
            public Int32 InternalStatusID;
            public Guid ProductionStatusID;
            public string ProductionStatusName;
            public string RackLocation;

            public string AutoLocation;  //added in 4.6
            public string AutoARApplyEvent;  //added in 4.6
            public string AutoARApplyEventRoute;  //added in 4.6
            public string AutoCCApplyEvent;  //added in 4.6
            public string AutoCCApplyEventRoute;  //added in 4.6

            /// <summary>
            /// Null when the status change is not tied to a route.
            /// </summary>
            public Guid? RouteID;
        }

        public class UpdateProductionStatusResult
        {
            public long InstanceNumber;

            public bool Success;
            public string Message;

            /// <summary>
            /// Starts empty, so a reply without PriceLaterItems still yields a usable list.
            /// </summary>
            public List<PriceLaterItem> PriceLaterItems = new List<PriceLaterItem>();
        }

        public class PriceLaterItem
        {
            public Guid ItemInstanceID;

            public string DepartmentName;
            public string CategoryName;
            public string ItemName;
            public decimal Price;
        }

        /// <summary>
        /// Requires SPOTApp.CurrentStoreSettings and SPOTApp.CurrentStore to be loaded, normally by
        /// LoadStores. A null in either raises an exception that the catch below returns as a
        /// failure. The step is found by name, then mapped to an internal status before anything is
        /// sent.
        /// </summary>
        public async Task<APITResult<UpdateProductionStatusResult>> UpdateProductionStatus(string processStepName, string invoiceKey, string location, string autoLocation, Guid spUserID, Guid? storeRouteID = null, Dictionary<string, string> additionalEventProperties = null)
        {
            try
            {
                // Null names compare as empty, and the first step with a matching name wins when
                // names repeat.
                var processStep = SPOTApp.CurrentStoreSettings.ProcessSteps.FirstOrDefault(p => (p.Name ?? "") == (processStepName ?? ""));
                if (processStep == null)
                {
                    return new APITResult<UpdateProductionStatusResult> { Failed = true, Message = $"Could not find step '{processStepName}'" };
                }
                var request = new UpdateProductionStatusRequest();
                request.InvoiceKey = invoiceKey;
                request.PersistenceDateTime = DateTime.Now;
                request.SPAccountNodeID = SPOTApp.CurrentStore.InstanceID;
                request.SPUserID = spUserID;
                // Maps the step's internal status name to a numeric ID, with "Closed" and
                // "Closed-Paid" sharing 130. For example, "Ready" gives 129. Any other name,
                // including null, leaves the ID at 0.
                switch (processStep.InternalStatusName ?? "")
                {
                    case "In Process":
                        request.InternalStatusID = 128;
                        break;
                    case "Ready":
                        request.InternalStatusID = 129;
                        break;
                    case "Closed":
                    case "Closed-Paid":
                        request.InternalStatusID = 130;
                        break;
                    case "Closed-Write off":
                        request.InternalStatusID = 132;
                        break;
                }
                request.ProductionStatusID = processStep.InstanceID;
                request.ProductionStatusName = processStep.Name;
                request.RackLocation = location;
                request.AutoLocation = autoLocation;  //added in 4.6

                request.AutoARApplyEvent = SPOTApp.CurrentStoreSettings.AutoARApplyEvent;  //added in 4.6
                request.AutoARApplyEventRoute = SPOTApp.CurrentStoreSettings.AutoARApplyEventRoute;  //added in 4.6

                request.AutoCCApplyEvent = SPOTApp.CurrentStoreSettings.AutoCCApplyEvent;  //added in 4.6
                request.AutoCCApplyEventRoute = SPOTApp.CurrentStoreSettings.AutoCCApplyEventRoute;  //added in 4.6

                request.RouteID = storeRouteID;

                // A step with an unmapped status is rejected here, after the request is built but
                // before anything is sent.
                if (request.InternalStatusID == 0)
                {
                    return new APITResult<UpdateProductionStatusResult> { Failed = true, Message = $"Internal status for {processStep.InternalStatusName} is not set" };
                }
                // The wait view is suppressed, retry stays enabled, and the caller's event
                // properties go into the diagnostics event.
                var result = await ExecuteTRequest<UpdateProductionStatusRequest, UpdateProductionStatusResult>("SPOTTracUpdateProductionStatus", request, true, false, additionalEventProperties);

                //Diagnostic output of the submitted request
                System.Console.WriteLine(request.InvoiceKey);
                // The request fields are printed after the call returns, whether it succeeded or
                // not.
                System.Console.WriteLine(request.PersistenceDateTime);
                System.Console.WriteLine(request.SPAccountNodeID);
                System.Console.WriteLine(request.SPUserID);
                System.Console.WriteLine(request.InternalStatusID);
                System.Console.WriteLine(request.ProductionStatusID);
                System.Console.WriteLine(request.ProductionStatusName);
                System.Console.WriteLine(request.RackLocation);
                System.Console.WriteLine(request.AutoLocation);  //added in 4.6
                System.Console.WriteLine(request.AutoARApplyEvent);  //added in 4.6
                System.Console.WriteLine(request.AutoARApplyEventRoute);  //added in 4.6
                System.Console.WriteLine(request.AutoCCApplyEvent);  //added in 4.6
                System.Console.WriteLine(request.AutoCCApplyEventRoute);  //added in 4.6
                System.Console.WriteLine(request.RouteID);
                // Prefixes the failure message so callers can tell this call's failures apart. For
                // example, "Request Cancelled" becomes "UpdateProductionStatus api error: Request
                // Cancelled".
                if (result.Failed)
                {
                    result.Message = $"UpdateProductionStatus api error: {result.Message}";
                }
                return result;
            }
            catch (Exception ex)
            {
                return new APITResult<UpdateProductionStatusResult> { Failed = true, Exception = ex, Message = $"UpdateProductionStatus error: {ex.Message}" };
            }
        }
        #endregion
    }
}
