/*
 * Wraps one JSON-over-HTTP endpoint: each API operation builds an SPOTAPIBody envelope that names
 * a request type, carries the account key, an optional session ID and optional arguments encoded
 * as base64 JSON, and posts it to QRequestAPIURL. ExecuteCall performs the exchange. It
 * decompresses gzip or deflate replies through ResponseBody and deserializes them into
 * SPOTAPIBaseResponseModel<T>. ErrorCheck then turns transport failures, empty replies and Failed
 * flags into exceptions and unwraps ReturnObject. The session provider, request factory and
 * optional event logger are injected through setters and must be in place before operations run.
 * Most operations ask the provider for a session first; GetToken and GetWidgetMetadata send
 * SecurityID instead.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json;
using SPOT.Mobile.Client.AppFramework;
using System.Net;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI
{
	/// <summary>
	/// Apart from the injected collaborators, the only state is the public configuration below.
	/// Changing QRequestAPIURL, AccountKey or SecurityID on an instance affects every request it
	/// builds afterwards.
	/// </summary>
	public class SPOTAPIClient
	{
        /// <summary>
        /// Supplies SPOTAPISessionModel instances whose SessionID goes into each envelope. It is
        /// dereferenced without a check by every operation that fetches a session, so
        /// SetSessionProvider must run first.
        /// </summary>
        private ISessionProvider _sessionManager;
        /// <summary>
        /// Creates a fresh request object for every ExecuteCall. It is used without a null check,
        /// so SetRequestFactory is a precondition for any call.
        /// </summary>
        private IHttpWebRequestFactory _requestFactory;
        /// <summary>
        /// Optional. ExecuteCall checks for null before notifying it, so a client with no logger
        /// still works.
        /// </summary>
        private IEventLogger _eventLogger;
        /// <summary>
        /// Passed as the first argument of every _sessionManager.GetSession call made by the
        /// operations below. The constructor sets it, and it can be replaced later.
        /// </summary>
        public string OSDescription { get; set; }
        /// <summary>
        /// Handed to the SPOTAPIBody constructor in GetBody, so it travels inside the JSON envelope
        /// rather than as an HTTP header set here.
        /// </summary>
        public string UserAgent { get; set; }

        /// <summary>
        /// Every operation posts to this one URL. The server-side operation is chosen by the
        /// request type inside the body, not by the path.
        /// </summary>
        public string QRequestAPIURL = "https://devapi.service.example/q";
        /// <summary>
        /// Copied into every envelope by GetBody, whichever operation is called.
        /// </summary>
        public string AccountKey = "YOUR_ACCOUNT_KEY";
        /// <summary>
        /// Attached only by GetToken and GetWidgetMetadata, the two operations that build their
        /// envelope without a session ID.
        /// </summary>
        public string SecurityID = "YOUR_SECURITY_ID";

        private const int ProtocolError = 7;

        protected const string UnableToLoadAccountMessage = "Unable to load account.";
        /// <summary>
        /// These texts and LoginFailedMessage are compared with ordinal, case-sensitive equality
        /// against a failed login's Message in ErrorCheck. Editing them changes which failures
        /// become SPOTAPILoginException instead of SPOTAPIException.
        /// </summary>
        protected const string UnableToVerifyAuthTokenMessage = "Unable to verify auth token.";
        protected const string InvalidUserOrPasswordMessage = "Invalid user or password";
        protected const string LoginFailedMessage = "Login Failed";

        Newtonsoft.Json.JsonSerializer _serializer = new JsonSerializer();

        /// <summary>
        /// A null userAgent falls back to the fixed default, but an empty string is kept as given.
        /// osDescription is stored unchanged, null included.
        /// </summary>
        public SPOTAPIClient(string userAgent, string osDescription)
        {
            UserAgent = userAgent != null ? userAgent : "SPOT VELRENIA MOBILE 3.0";
            OSDescription = osDescription;
        }

        /// <summary>
        /// Sends one request and returns the parsed reply, or null for an empty body. A status
        /// other than 200 throws a plain Exception. A protocol-level WebException whose response
        /// body parses as T is returned as if it were a normal reply, so ErrorCheck can read its
        /// Failed flag and Message. Every other failure propagates to the caller.
        /// </summary>
        protected async Task<T> ExecuteCall<T>(string url, string method, object body) where T : class
        {
            // The notification comes before the request is built. For an SPOTAPIBody the request
            // type is reported (for example "Ping"); for any other body, or a null one, the URL is
            // reported instead.
            if (_eventLogger != null)
            {
                _eventLogger.NotifyRequest((body as SPOTAPIBody)?.RequestType ?? url);
            }
            // No request object is reused; each call gets a new one from the factory, configured
            // from scratch below.
            var request = _requestFactory.Create(url);

            request.ContentType = "application/json";
            // Timeout is measured in milliseconds, so 30 seconds becomes 30000.
            request.Timeout = (int)TimeSpan.FromSeconds(30).TotalMilliseconds;
            // The server may compress its reply with either scheme, which is why every response is
            // read through ResponseBody rather than used raw.
            request.Headers.Add(HttpRequestHeader.AcceptEncoding, "gzip, deflate");
            request.Method = method;

            // With a null body no request stream is opened at all. Every operation in this class
            // passes an envelope, so they all write one.
            if (body != null)
            {
                // Null properties are left out of the JSON instead of being written as null. This
                // matches the settings ToBase64Json uses for the nested arguments.
                var bodyString = JsonConvert.SerializeObject(body,
                    new JsonSerializerSettings()
                    {
                        NullValueHandling = NullValueHandling.Ignore
                    });
                // The body must be fully written before the response is requested. The using block
                // closes the request stream before GetResponseAsync runs.
                var bytes = System.Text.Encoding.UTF8.GetBytes(bodyString);

                using (var dataStream = await request.GetRequestStreamAsync())
                {
                    await dataStream.WriteAsync (bytes, 0, bytes.Length);
                }
            }

            try
            {
                // Disposing the response releases the connection even when a later step throws.
                using (var response = await request.GetResponseAsync() as HttpWebResponse)
                {
                    // Any other status, including 2xx codes such as 204, raises a plain Exception.
                    // It is not a WebException, so the catch below skips it and ErrorCheck
                    // rethrows it unchanged.
                    if (response.StatusCode != HttpStatusCode.OK)
                        throw new Exception(String.Format("Error fetching data. Status code: {0}", response.StatusCode));

                    // The decompressing wrapper returned by ResponseBody is what the reader
                    // consumes, so gzip or deflate payloads arrive here as plain text.
                    using (var stream = ResponseBody(response))
                    {
                        using (var reader = new StreamReader(stream))
                        using (var jsonTextReader = new JsonTextReader(reader))
                        {
                            // The whole body is read into a string first, so an empty reply can be
                            // detected before any JSON parsing happens.
                            var json = reader.ReadToEnd();

                            // An empty reply yields null, which ErrorCheck then reports as
                            // SPOTAPIException "Data is NULL".
                            if (string.IsNullOrEmpty(json))
                                return null;

                            // Parses into the full response envelope type chosen by the caller,
                            // such as SPOTAPIBaseResponseModel<LoginReturnObject>.
                            return JsonConvert.DeserializeObject<T>(json);
                        }
                    }
                }
            }
            catch (WebException exc)
            {
                // Only protocol errors, where a server answered with an error status, may carry a
                // usable payload. Timeouts, name resolution failures and similar statuses go
                // straight to the rethrow.
                if (exc.Status == WebExceptionStatus.ProtocolError)
                {
                    //The HTTP protocol reported an error.Response exists!
                    if (exc.Response != null)
                    {
                        // Error replies may still hold a normal envelope. Parsing it lets
                        // ErrorCheck raise SPOTAPIException or SPOTAPILoginException with the
                        // server's message instead of a network exception. If reading or parsing
                        // throws, the empty catch discards that and the original WebException is
                        // rethrown. An empty error body parses to null and ends as "Data is NULL".
                        try
                        {
                            {
                                // The error response may be compressed too, so it goes through the
                                // same ResponseBody decoding as a successful one.
                                using (StreamReader streamReader = new StreamReader(ResponseBody((HttpWebResponse)exc.Response)))
                                {
                                    {
                                        var errorBody = streamReader.ReadToEnd();

                                        return JsonConvert.DeserializeObject<T>(errorBody);
                                    }
                                }
                            }
                        }
                        catch { }
                    }
                }
                // Reached for non-protocol errors, for protocol errors without a response, and
                // when the error body could not be parsed. ErrorCheck maps it to
                // SPOTAPINetworkConnectException.
                throw exc;
            }
        }

        // The response's body, decompressed as its encoding says (the request accepts gzip and deflate).
        private static Stream ResponseBody(HttpWebResponse response)
        {
            // The header test is a case-insensitive substring match, so "GZIP" or "x-gzip" both
            // select gzip. gzip is checked first, so a value mentioning both schemes picks gzip.
            // Any other value, including an empty one, returns the raw stream.
            Stream stream = response.GetResponseStream();
            if (response.ContentEncoding.ToLower().Contains("gzip"))
            {
                // With the default leaveOpen of false, disposing this wrapper also disposes the
                // network stream, so callers only need to dispose what is returned.
                stream = new GZipStream(stream, CompressionMode.Decompress);
            }
            else if (response.ContentEncoding.ToLower().Contains("deflate"))
            {
                stream = new DeflateStream(stream, CompressionMode.Decompress);
            }
            return stream;
        }

        /// <summary>
        /// Serializes with nulls omitted, encodes as UTF-8, then base64. For example, new { A = 1 }
        /// becomes {"A":1}, bytes 7B 22 41 22 3A 31 7D, and then "eyJBIjoxfQ==". GetBody uses this
        /// to nest the arguments as a string inside the outer JSON envelope.
        /// </summary>
        protected string ToBase64Json(object data)
        {
            var json = JsonConvert.SerializeObject(data,
                new JsonSerializerSettings()
                {
                    NullValueHandling = NullValueHandling.Ignore
                });

            return Convert.ToBase64String(Encoding.UTF8.GetBytes(json));
        }

        /// <summary>
        /// Replaces the factory used by every later ExecuteCall. A null value is stored as is and
        /// only fails when the next request is created.
        /// </summary>
        public void SetRequestFactory(IHttpWebRequestFactory requestFactory)
        {
            _requestFactory = requestFactory;
        }

        /// <summary>
        /// Replaces the provider used by the session-fetching operations and the internal session
        /// helpers from the next call onward.
        /// </summary>
        public void SetSessionProvider(ISessionProvider sessionProvider)
        {
            _sessionManager = sessionProvider;
        }

        /// <summary>
        /// Passing null turns request notifications off, because ExecuteCall skips the logger when
        /// it is null.
        /// </summary>
        public void SetEventLogger(IEventLogger eventLogger)
        {
            _eventLogger = eventLogger;
        }

        /// <summary>
        /// Builds the envelope every operation sends: request type and UserAgent through the
        /// constructor, then AccountKey, then SessionID only when one is given. When args is
        /// non-null it becomes the base64 JSON Body. With null sessionID or args those properties
        /// keep whatever the constructor left, and ExecuteCall omits them if that is null.
        /// </summary>
        SPOTAPIBody GetBody(string requestType, string sessionID, object args = null)
        {
            var body = new SPOTAPIBody(requestType, UserAgent);
            body.AccountKey = AccountKey;
            if (sessionID != null)
            {
                body.SessionID = sessionID;
            }

            //Include Body in request.
            if (args != null)
            {
                // The arguments are serialized on their own, with nulls omitted, and encoded
                // before the outer envelope is serialized. The server therefore receives JSON
                // whose Body field is a base64 string of another JSON document.
                body.Body = ToBase64Json(args);
            }

            return body;
        }

        /// <summary>
        /// Runs the call and turns its outcome into either the ReturnObject or an exception.
        /// WebException and TaskCanceledException become SPOTAPINetworkConnectException. Any other
        /// exception, such as the non-200 Exception or a JSON parse error, passes through
        /// unchanged. A null envelope becomes "Data is NULL". A Failed envelope becomes a login or
        /// general exception. ReturnObject itself may still be null or default.
        /// </summary>
        async Task<T> ErrorCheck<T>(Func<Task<SPOTAPIBaseResponseModel<T>>> func)
        {
            SPOTAPIBaseResponseModel<T> loginReturnObject = null;

            try
            {
                loginReturnObject = await func.Invoke();
            }
            catch (Exception e)
            {
                // The original exception is not attached; callers only learn that the network or
                // the task failed, for example when a pending task is cancelled.
                if (e is WebException || e is TaskCanceledException)
                {
                    throw new SPOTAPINetworkConnectException();
                }
                else
                    throw;
            }

            // Happens when ExecuteCall got an empty body, or when an error body parsed to null.
            if (loginReturnObject == null)
            {
                throw new SPOTAPIException("Data is NULL");
            }
            if (loginReturnObject.Failed)
            {
                // This type test holds only when T is LoginReturnObject, which in this class means
                // Login and LoginViaExternalAuth. A failure with the same message from any other
                // operation takes the general path below.
                if (loginReturnObject is SPOTAPIBaseResponseModel<LoginReturnObject>)
                {
                    // The comparison is exact. A null Message matches none of the three, so it
                    // goes to the general exception, and so does a login failure reporting
                    // UnableToLoadAccountMessage.
                    if (loginReturnObject.Message == LoginFailedMessage ||
                        loginReturnObject.Message == InvalidUserOrPasswordMessage ||
                        loginReturnObject.Message == UnableToVerifyAuthTokenMessage)
                    {
                        // For "Login Failed", MessageDetails is set to an empty string. For the
                        // other two texts it carries the message itself; for example, "Invalid
                        // user or password" becomes MessageDetails unchanged. MessageHtml is
                        // always copied from the reply.
                        throw new SPOTAPILoginException()
                            {
                                MessageDetails = loginReturnObject.Message.Equals(LoginFailedMessage) ? string.Empty : loginReturnObject.Message,
                                MessageHtml = loginReturnObject.MessageHtml
                            };
                    }
                }

				// The server's Message becomes the exception message. MessageDetails and
				// MessageHtml are copied from the envelope as they are.
				throw new SPOTAPIException(loginReturnObject.Message)
				{
					MessageDetails = loginReturnObject.MessageDetails,
                    MessageHtml = loginReturnObject.MessageHtml
                };
            }

            // Success path: the payload is returned unchanged. For value types such as Guid, an
            // absent ReturnObject comes back as the default value.
            return loginReturnObject.ReturnObject;
        }

        /// <summary>
        /// Delegates entirely to the provider; the credentials go straight to
        /// GetSessionWithCredentials with no added checks.
        /// </summary>
        internal async Task<SPOTAPISessionModel> GetSession(string login, string password, string osDescription)
        {
            return await _sessionManager.GetSessionWithCredentials(login, password, osDescription);
        }

        /// <summary>
        /// Forwards the external provider name and token to the provider's authorization-based
        /// session lookup.
        /// </summary>
        internal async Task<SPOTAPISessionModel> GetSessionViaExternalAuth(string authProvider, string authToken, string osDescription)
        {
            return await _sessionManager.GetSessionWithAuthorization(authProvider, authToken, osDescription);
        }

        internal async Task<SPOTAPISessionModel> GetCurrentSession(string osDescription)
        {
            // Passes false as the second argument, like most operations in this class.
            return await _sessionManager.GetSession(osDescription, false);
        }

        internal void ClearSessionAndCredentials()
        {
            // Clears whatever the provider stores. GenerateMobileLoginCode also calls this before
            // it requests a session.
            _sessionManager.ClearSessionAndCredentials();
        }

        /// <summary>
        /// Needs no session. The envelope is sent without a session ID but with SecurityID added
        /// after GetBody, so it can run before any login.
        /// </summary>
        public async Task<GetTokenReturnObject> GetToken()
        {
            var body = this.GetBody("GetToken", null);
            body.SecurityID = this.SecurityID;
            var returnObject = await ErrorCheck<GetTokenReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetTokenReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        /// <summary>
        /// The session ID comes from the caller, not the provider. The credentials travel in the
        /// base64 Body as Login, Password and OSDescription. Because T is LoginReturnObject,
        /// credential failures arrive as SPOTAPILoginException.
        /// </summary>
        public async Task<LoginReturnObject> Login(string login, string password, string sessionID, string osDescription)
        {
            var body = this.GetBody("Login", sessionID, new { Login = login, Password = password, OSDescription = osDescription });
            var returnObject = await ErrorCheck<LoginReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<LoginReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<LoginReturnObject> LoginViaExternalAuth(string authProvider, string authToken, string sessionID, string osDescription)
        {
            // Uses the same "Login" request type as Login. Only the argument fields differ:
            // AuthProvider and AuthToken replace Login and Password.
            var body = this.GetBody("Login", sessionID, new { AuthProvider = authProvider, AuthToken = authToken, OSDescription = osDescription });
            var returnObject = await ErrorCheck<LoginReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<LoginReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        /// <summary>
        /// Sends the "Logoff" request type with the provider's current session ID. It does not
        /// clear the provider's stored session; ClearSessionAndCredentials does that separately.
        /// </summary>
        public async Task<EmptyReturnObject> Logout()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("Logoff", session.SessionID);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> Ping(SPOTAPISessionModel session)
        {
            // Uses the session passed in rather than asking the provider, so a specific session
            // can be checked. Only its SessionID is read.
            var body = this.GetBody("Ping", session.SessionID);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> ChangePassword(ChangePasswordArgs args)
        {
            // Same pattern as most operations below: fetch the current session with the flag
            // false, wrap the typed arguments, post, and let ErrorCheck unwrap the result.
            // EmptyReturnObject results carry no data beyond success.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("ChangePassword", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<PasswordReminderReturnObject> RememberPasswordRequest(PasswordReminderArgs args)
        {
            // Takes its session from the provider like the logged-in operations, then sends the
            // reminder arguments as the Body.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("RememberPasswordRequest", session.SessionID, args);
            var returnObject = await ErrorCheck<PasswordReminderReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<PasswordReminderReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> RememberPasswordFinish(FinishPasswordReminderArgs args)
        {
            // Completes the reminder flow under the provider's current session. The result is
            // EmptyReturnObject, so success is signalled only by the absence of an exception.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("RememberPasswordFinish", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GenerateMobileLoginCodeReturnObject> GenerateMobileLoginCode(GenerateMobileLoginCodeParams args)
        {
            // Clearing happens before GetSession, so any logged-in session and stored credentials
            // are discarded even if the code request later fails. The request then goes out under
            // whatever session the provider returns after clearing.
            _sessionManager.ClearSessionAndCredentials();
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("GenerateMobileLoginCode", session.SessionID, args);
            var returnObject = await ErrorCheck<GenerateMobileLoginCodeReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GenerateMobileLoginCodeReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<ValidateMobileLoginCodeReturnObject> ValidateMobileLoginCode(ValidateMobileLoginCodeParams args)
        {
            // Validation runs under the provider's current session. Unlike
            // GenerateMobileLoginCode, nothing is cleared first.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("ValidateMobileLoginCode", session.SessionID, args);
            var returnObject = await ErrorCheck<ValidateMobileLoginCodeReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<ValidateMobileLoginCodeReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<ResetWithMobileLoginCodeReturnObject> ResetWithMobileLoginCode(ResetWithMobileLoginCodeParams args)
        {
            // Same shape as ValidateMobileLoginCode, but it sends the "ResetWithMobileLoginCode"
            // request type with its own parameter type.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("ResetWithMobileLoginCode", session.SessionID, args);
            var returnObject = await ErrorCheck<ResetWithMobileLoginCodeReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<ResetWithMobileLoginCodeReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<LocalitySettingsReturnObject> GetLocalitySettings(GetLocalitySettingsParams args)
        {
            // The parameters are sent as the Body unchanged, with null members omitted by
            // ToBase64Json.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("GetLocalitySettings", session.SessionID, args);
            var returnObject = await ErrorCheck<LocalitySettingsReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<LocalitySettingsReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> ConvertToDelivery(ConvertToDeliveryArgs args)
        {
            // Passes true as the provider's second argument, unlike most operations. CheckAddress,
            // CheckEmail, ValidateEmail, ValidatePhoneNumber, CheckReferral and SaveCustomer do
            // the same.
            var session = await _sessionManager.GetSession(OSDescription, true);
            var body = this.GetBody("ConvertToDelivery", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<AddressAndLocation> CheckAddress(CheckAddressArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, true);
            // Only the listed address fields are sent, under their own member names, and
            // ForceAlternateAddress is always true. Any other member of CheckAddressArgs never
            // reaches the server.
            var body = this.GetBody("CheckAddress", session.SessionID, new
                {
                    args.Address1,
                    args.Address2,
                    args.City,
                    args.State,
                    args.Zip,
                    args.DisableRouteCheck,
                    ForceAlternateAddress = true
                });

            var returnObject = await ErrorCheck<AddressAndLocation>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<AddressAndLocation>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> CheckEmail(CheckEmailArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, true);
            // Like ConvertToDelivery, this asks the provider with true. Success is reported only
            // through the absence of an exception.
            var body = this.GetBody("CheckEmail", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<ValidateEmailReturnObject> ValidateEmail(ValidateEmailArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, true);
            // Also passes true to GetSession. Unlike CheckEmail it returns a
            // ValidateEmailReturnObject payload.
            var body = this.GetBody("ValidateEmail", session.SessionID, args);
            var returnObject = await ErrorCheck<ValidateEmailReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<ValidateEmailReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> ValidatePhoneNumber(ValidatePhoneNumberParams args)
        {
            var session = await _sessionManager.GetSession(OSDescription, true);
            // Passes true to GetSession and returns EmptyReturnObject, so failures surface only as
            // exceptions from ErrorCheck.
            var body = this.GetBody("ValidatePhoneNumber", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> CheckReferral(CheckEmailArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, true);
            // Reuses CheckEmailArgs but sends the "ReferralExists" request type. A failed envelope
            // surfaces as SPOTAPIException.
            var body = this.GetBody("ReferralExists", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> CreateReferralRequest(CreateReferralRequestArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Unlike CheckReferral, this fetches the session with false.
            var body = this.GetBody("CreateReferralRequest", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> IssueAward(IssueAwardArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Issues the award under the current session. The outcome is EmptyReturnObject, so
            // success means no exception was thrown.
            var body = this.GetBody("IssueAward", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetCouponsListReturnObject> GetCoupons(GetCouponsArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends GetCouponsArgs as the Body. The list comes back wrapped in
            // GetCouponsListReturnObject.
            var body = this.GetBody("GetCoupons", session.SessionID, args);
            var returnObject = await ErrorCheck<GetCouponsListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetCouponsListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetRedeemedCouponsListReturnObject> GetRedeemedCoupons()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Method and request type differ: this sends "GetRedeemedCouponsHistory" and no
            // arguments.
            var body = this.GetBody("GetRedeemedCouponsHistory", session.SessionID);
            var returnObject = await ErrorCheck<GetRedeemedCouponsListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetRedeemedCouponsListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetNotificationsListReturnObject> GetNotifications()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends no arguments, so the envelope has no Body; only the session identifies whose
            // notifications are wanted.
            var body = this.GetBody("GetNotifications", session.SessionID);
            var returnObject = await ErrorCheck<GetNotificationsListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetNotificationsListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }
      
        public async Task<GetNotificationsV2ReturnObject> GetNotificationsV2()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Same shape as GetNotifications, but with the "GetNotificationsV2" request type and
            // its own result type.
            var body = this.GetBody("GetNotificationsV2", session.SessionID);
            var returnObject = await ErrorCheck<GetNotificationsV2ReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetNotificationsV2ReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetCouponImageReturnObject> GetCouponImage(GetCouponImageArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends GetCouponImageArgs as the Body and returns the image payload type.
            var body = this.GetBody("GetCouponImage", session.SessionID, args);
            var returnObject = await ErrorCheck<GetCouponImageReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetCouponImageReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> SaveCustomer(SaveCustomerArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, true);
            // The request type depends on the session. A null or empty CustomerID sends
            // "Signup_VELRENIA"; any other value, such as an existing ID, sends "SaveCustomer".
            // The same args are sent either way.
            var body = this.GetBody(string.IsNullOrEmpty(session.CustomerID) ? "Signup_VELRENIA" : "SaveCustomer", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetCustomerReturnObject> GetCustomer()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends "CustomerDetailNoBarcodes"; GetCustomerWithBarcode below sends
            // "CustomerDetail" and returns the same result type.
            var body = this.GetBody("CustomerDetailNoBarcodes", session.SessionID);
            var returnObject = await ErrorCheck<GetCustomerReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetCustomerReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetCustomerReturnObject> GetCustomerWithBarcode()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Same result type as GetCustomer, but the "CustomerDetail" request type.
            var body = this.GetBody("CustomerDetail", session.SessionID);
            var returnObject = await ErrorCheck<GetCustomerReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetCustomerReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetPreferencesListReturnObject> GetPreferences()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // No arguments; the result is scoped by the session alone.
            var body = this.GetBody("GetPreferences", session.SessionID);
            var returnObject = await ErrorCheck<GetPreferencesListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetPreferencesListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetSettingsReturnObject> GetSettings()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // No arguments; the result type is GetSettingsReturnObject.
            var body = this.GetBody("GetSettings", session.SessionID);
            var returnObject = await ErrorCheck<GetSettingsReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetSettingsReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetStatesListReturnObject> GetStates()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Fetches the list of states with no arguments.
            var body = this.GetBody("GetStates", session.SessionID);
            var returnObject = await ErrorCheck<GetStatesListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetStatesListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<Guid?> GetRecommendedRouteId(GetRecommendedRouteArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Shares the "GetRecommendedRoute" request type with GetRecommendedRouteInfo.
            // TypeToReturn 0 here expects a Guid? payload, while 1 there expects RouteInfo. A
            // missing ReturnObject yields null.
            var body = this.GetBody("GetRecommendedRoute", session.SessionID, new
            {
                EntryMode = args.EntryMode,
                Address = args.Address,
                Location = args.Location,
                TypeToReturn = 0
            });
            var returnObject = await ErrorCheck<Guid?>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<Guid?>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<RouteInfo> GetRecommendedRouteInfo(GetRecommendedRouteArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // TypeToReturn is 1, so the same request is parsed as RouteInfo instead of a bare
            // Guid.
            var body = this.GetBody("GetRecommendedRoute", session.SessionID, new
            {
                EntryMode = args.EntryMode,
                Address = args.Address,
                Location = args.Location,
                TypeToReturn = 1
            });
            var returnObject = await ErrorCheck<RouteInfo>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<RouteInfo>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> NotifyPickup(NotifyPickupArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Posts the pickup notification arguments and returns EmptyReturnObject.
            var body = this.GetBody("NotifyPickup", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetCreditCardSettingsReturnObject> GetCreditCardSettings()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // No arguments; returns the credit card settings payload.
            var body = this.GetBody("GetCreditCardSettings", session.SessionID);
            var returnObject = await ErrorCheck<GetCreditCardSettingsReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetCreditCardSettingsReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<SaveSignUpAttemptReturnObject> SaveSignUpAttempt(SaveSignUpAttemptArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // The request type is spelled "SaveSignupAttempt", with a lower-case u, and that is
            // the exact string sent.
            var body = this.GetBody("SaveSignupAttempt", session.SessionID, args);
            var returnObject = await ErrorCheck<SaveSignUpAttemptReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<SaveSignUpAttemptReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetStoreListReturnObject> GetStoreList(string sessionID = null)
        {
            // A caller-supplied ID is used as is; only null falls back to the provider. An empty
            // string counts as supplied and is sent.
            var session = sessionID ?? (await _sessionManager.GetSession(OSDescription, false)).SessionID;

            var body = this.GetBody("StoreList", session);
            var returnObject = await ErrorCheck<GetStoreListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetStoreListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetStoreListReturnObject> GetFranchiseStoreList(GetFranchiseStoreListArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Returns the same result type as GetStoreList, but sends the "GetFranchiseStoreList"
            // request type with arguments.
            var body = this.GetBody("GetFranchiseStoreList", session.SessionID, args);
            var returnObject = await ErrorCheck<GetStoreListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetStoreListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetFranchiseConstituentAppSettingsListReturnObject> GetFranchiseConstituentAppSettings(GetFranchiseConstituentAppSettingsArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends the franchise constituent arguments and returns the list wrapper type.
            var body = this.GetBody("GetFranchiseConstituentAppSettings", session.SessionID, args);
            var returnObject = await ErrorCheck<GetFranchiseConstituentAppSettingsListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetFranchiseConstituentAppSettingsListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetPriceTableReturnObject> GetPriceTable(GetPriceTableArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends GetPriceTableArgs and returns the price table payload.
            var body = this.GetBody("GetPriceTable", session.SessionID, args);
            var returnObject = await ErrorCheck<GetPriceTableReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetPriceTableReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetRouteDeliveryZonesReturnObject> GetRouteDeliveryZones()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Method and request type differ: this sends "GetDeliveryZones" with no arguments.
            var body = this.GetBody("GetDeliveryZones", session.SessionID);
            var returnObject = await ErrorCheck<GetRouteDeliveryZonesReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetRouteDeliveryZonesReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<List<ServicePlanStopMultiCustomer>> RetrieveServicePlanCustomers(ServicePlanCustomerIDParams args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // The payload is a bare list, so ErrorCheck returns the list itself, or null when
            // ReturnObject is absent.
            var body = this.GetBody("RetrieveServicePlanCustomers", session.SessionID, args);
            var returnObject = await ErrorCheck<List<ServicePlanStopMultiCustomer>>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<List<ServicePlanStopMultiCustomer>>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<Guid> SaveServicePlanCustomer(ServicePlanStopMultiCustomer args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Returns a Guid. If ReturnObject is missing from the reply, the result is the
            // default, all-zero Guid rather than null.
            var body = this.GetBody("SaveServicePlanCustomer", session.SessionID, args);
            var returnObject = await ErrorCheck<Guid>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<Guid>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<List<MultiCustomerStop>> RetrieveMultiCustomerStopsByAddress(Address address)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // The Address itself is the argument object, serialized whole into the base64 Body.
            var body = this.GetBody("RetrieveMultiCustomerStopsByAddress", session.SessionID, address);
            var returnObject = await ErrorCheck<List<MultiCustomerStop>>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<List<MultiCustomerStop>>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetInvoiceListReturnObject> GetInvoiceList(GetInvoiceListArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends GetInvoiceListArgs under the "InvoicesList" request type.
            var body = this.GetBody("InvoicesList", session.SessionID, args);
            var returnObject = await ErrorCheck<GetInvoiceListReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetInvoiceListReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetInvoiceDetailsReturnObject> GetInvoiceDetails(Guid invoiceId)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // The single Guid is wrapped as InvoiceId under the "InvoiceDetail" request type.
            // Json.NET writes the Guid as its hyphenated string form.
            var body = this.GetBody("InvoiceDetail", session.SessionID, new
                {
                    InvoiceId = invoiceId
                });
            var returnObject = await ErrorCheck<GetInvoiceDetailsReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetInvoiceDetailsReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetInvoiceListGarmentReturnObject> GetInvoiceListGarment(GetInvoiceListGarmentArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends GetInvoiceListGarmentArgs under the "InvoicesByGarment" request type.
            var body = this.GetBody("InvoicesByGarment", session.SessionID, args);
            var returnObject = await ErrorCheck<GetInvoiceListGarmentReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetInvoiceListGarmentReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> CloseInvoice(CloseInvoiceArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Posts the close request and returns EmptyReturnObject.
            var body = this.GetBody("CloseInvoice", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<CheckScheduleDeliveryReturnObject> CheckScheduleDelivery(CheckScheduleDeliveryParams args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends the schedule-check parameters and returns a CheckScheduleDeliveryReturnObject.
            var body = this.GetBody("CheckScheduleDelivery", session.SessionID, args);
            var returnObject = await ErrorCheck<CheckScheduleDeliveryReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<CheckScheduleDeliveryReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetReadyOrdersSummaryResponse> GetReadyOrdersSummary(GetReadyOrdersSummaryParams args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // The result type is named Response rather than ReturnObject, but it is unwrapped by
            // ErrorCheck the same way.
            var body = this.GetBody("GetReadyOrdersSummary", session.SessionID, args);
            var returnObject = await ErrorCheck<GetReadyOrdersSummaryResponse>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetReadyOrdersSummaryResponse>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> SendEmail(SendEmailArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Posts the email arguments and returns EmptyReturnObject.
            var body = this.GetBody("SendEmail", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GiftCardInfoReturnObject> RedeemGiftCard(string giftCardNumber)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Wraps the card number as GiftCardNumber under "GiftCardRedeem".
            // RetrieveGiftCardBalance sends the same shape under "GiftCardBalance".
            var body = this.GetBody("GiftCardRedeem", session.SessionID, new { GiftCardNumber = giftCardNumber });
            var returnObject = await ErrorCheck<GiftCardInfoReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GiftCardInfoReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GiftCardInfoReturnObject> RetrieveGiftCardBalance(string giftCardNumber)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Same payload shape and result type as RedeemGiftCard, but with the "GiftCardBalance"
            // request type.
            var body = this.GetBody("GiftCardBalance", session.SessionID, new { GiftCardNumber = giftCardNumber });
            var returnObject = await ErrorCheck<GiftCardInfoReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GiftCardInfoReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<RetrieveGiftCardsReturnObject> RetrieveGiftCards()
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // No arguments; returns the gift cards known for the session.
            var body = this.GetBody("RetrieveGiftCards", session.SessionID);
            var returnObject = await ErrorCheck<RetrieveGiftCardsReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<RetrieveGiftCardsReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<GetProspectiveRouteVisitsReturnObject> GetProspectiveRouteVisits(int addressTypeId)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // The integer is sent under the property name AddressTypeID_Visit with the
            // "RequestVisits" request type.
            var body = this.GetBody("RequestVisits", session.SessionID, new { AddressTypeID_Visit = addressTypeId});
            var returnObject = await ErrorCheck<GetProspectiveRouteVisitsReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetProspectiveRouteVisitsReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<SaveRouteVisitRequestReturnObject> SaveRouteVisitRequest(SaveRouteVisitRequestArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends the visit arguments under the "PickupRequest" request type.
            var body = this.GetBody("PickupRequest", session.SessionID, args);
            var returnObject = await ErrorCheck<SaveRouteVisitRequestReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<SaveRouteVisitRequestReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<SaveRouteDeliveryRequestReturnObject> SaveRouteDeliveryRequest(SaveRouteDeliveryRequestArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends the delivery arguments under the "DeliveryRequest" request type.
            var body = this.GetBody("DeliveryRequest", session.SessionID, args);
            var returnObject = await ErrorCheck<SaveRouteDeliveryRequestReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<SaveRouteDeliveryRequestReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<string> SaveRouteVisitDelete(string scheduledVisitID, string date, string instructions)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // A null or empty ID sends the string form of Guid.Empty. Any other value is parsed by
            // new Guid, which throws FormatException before any request is sent. A valid ID is
            // re-serialized in lowercase hyphenated form, so a braced or uppercase input is
            // normalized. date and instructions pass through unchanged.
            var body = this.GetBody("DeletePickup", session.SessionID, new
            {
                ScheduledVisitID = (!string.IsNullOrEmpty(scheduledVisitID)
                    ? new Guid(scheduledVisitID)
                    : Guid.Empty).ToString(),
                RouteVisitDate = date,
                SpecialInstructions = instructions
            });
            var returnObject = await ErrorCheck<string>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<string>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> SaveCancellationRequest(SaveCancellationRequestArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends the cancellation arguments under the "CancellationRequest" request type.
            var body = this.GetBody("CancellationRequest", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }
        
        public async Task<EmptyReturnObject> SetPushToken(SetPushTokenArgs args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Registers the push token under the current session and returns EmptyReturnObject.
            var body = this.GetBody("SetPushToken", session.SessionID, args);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<List<AddressAndLocation>> PartialAddressLookup(PartialAddressLookupParams args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Returns a list of candidate addresses; AddressLookup below returns a single one.
            var body = this.GetBody("PartialAddressLookup", session.SessionID, args);
            var returnObject = await ErrorCheck<List<AddressAndLocation>>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<List<AddressAndLocation>>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<AddressAndLocation> AddressLookup(AddressLookupParams args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Same endpoint pattern; the payload is a single AddressAndLocation.
            var body = this.GetBody("AddressLookup", session.SessionID, args);

            var returnObject =await ErrorCheck<AddressAndLocation>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<AddressAndLocation>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<List<AutocompletePrediction>> GoogleAddressLookupAutocomplete (
            GoogleAddressLookupAutocompleteParams args)
        {
            // The lookup goes through this API, not directly to any outside service. Predictions
            // come back as a bare list.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("GoogleAddressLookupAutocomplete", session.SessionID, args);
            
            var returnObject = await ErrorCheck<List<AutocompletePrediction>>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<List<AutocompletePrediction>>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<AddressAndLocation> GoogleAddressLookupPlaceDetails (
            GoogleAddressLookupPlaceDetailsParams args)
        {
            // Resolves a chosen prediction to a full AddressAndLocation through the same envelope.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("GoogleAddressLookupPlaceDetails", session.SessionID, args);
            
            var returnObject = await ErrorCheck<AddressAndLocation>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<AddressAndLocation>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<EmptyReturnObject> SaveCustomerFeedback(SaveCustomerFeedbackParams feedbackParams)
        {
            // The feedback parameters are sent as the Body; the reply carries no data.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("SaveCustomerFeedback", session.SessionID, feedbackParams);
            var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<CustomerPaymentStatus> CheckPaymentStatus(CheckPaymentStatusParams args)
        {
            // Returns the payment status payload for the given parameters.
            var session = await _sessionManager.GetSession(OSDescription, false);
            var body = this.GetBody("CheckPaymentStatus", session.SessionID, args);
            var returnObject = await ErrorCheck<CustomerPaymentStatus>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<CustomerPaymentStatus>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

        public async Task<List<CustomerPaymentData>> PayCustomerOrders(PayCustomerOrdersParams args)
        {
            var session = await _sessionManager.GetSession(OSDescription, false);
            // Returns a list of CustomerPaymentData, one entry per payment record the server
            // reports.
            var body = this.GetBody("PayCustomerOrders", session.SessionID, args);
            var returnObject = await ErrorCheck<List<CustomerPaymentData>>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<List<CustomerPaymentData>>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }

		public async Task<GetLockerBanksReturnObject> GetLockerBanks(GetLockerBanksParams args)
		{
			var session = await _sessionManager.GetSession(OSDescription, false);
			// Method and request type differ: this sends "RetrieveLockerBanks".
			var body = this.GetBody("RetrieveLockerBanks", session.SessionID, args);
			var returnObject = await ErrorCheck<GetLockerBanksReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetLockerBanksReturnObject>>(this.QRequestAPIURL, "POST", body));

			return returnObject;
		}

		public async Task<GetLockerBankReturnObject> GetLockerBank(GetLockerBankParams args)
		{
			var session = await _sessionManager.GetSession(OSDescription, false);
            // Sends "RetrieveLockerBank" for a single bank, returning GetLockerBankReturnObject.
            var body = this.GetBody("RetrieveLockerBank", session.SessionID, args);
			var returnObject = await ErrorCheck<GetLockerBankReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetLockerBankReturnObject>>(this.QRequestAPIURL, "POST", body));

			return returnObject;
		}

		public async Task<EmptyReturnObject> PostLockerEvent(PostLockerEventParams args)
		{
			var session = await _sessionManager.GetSession(OSDescription, false);
			// Posts the locker event and returns EmptyReturnObject.
			var body = this.GetBody("PostLockerEvent", session.SessionID, args);
		    var returnObject = await ErrorCheck<EmptyReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<EmptyReturnObject>>(this.QRequestAPIURL, "POST", body));

		    return returnObject;
		}

        public async Task<LockerOrders> GetLockerOrders()
		{
			var session = await _sessionManager.GetSession(OSDescription, false);
			// Sends the "RetrieveLockerOrders2" request type with no arguments.
			var body = this.GetBody("RetrieveLockerOrders2", session.SessionID);
			var returnObject = await ErrorCheck<LockerOrders>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<LockerOrders>>(this.QRequestAPIURL, "POST", body));

			return returnObject;
		}

        public async Task<GetWidgetMetadataReturnObject> GetWidgetMetadata(GetWidgetMetadataArgs args)
        {
            // Like GetToken, this needs no session: sessionID is null and SecurityID is set on the
            // envelope before posting. The metadata arguments still go in the Body.
            var body = this.GetBody("GetWidgetMetadata", null, args);
            body.SecurityID = this.SecurityID;

            var returnObject =
                await ErrorCheck<GetWidgetMetadataReturnObject>(async () => await ExecuteCall<SPOTAPIBaseResponseModel<GetWidgetMetadataReturnObject>>(this.QRequestAPIURL, "POST", body));

            return returnObject;
        }
    }
    
}
