/*
 * Sends JSON requests to the Clearent REST gateway and turns the replies into typed payloads.
 * GetToken passes its call through ErrorCheck, which runs ExecuteRequest and turns network
 * failures, empty replies and payload errors into ClearentAPIException. ExecuteRequest builds each
 * HttpWebRequest from the client's properties: key headers, timeouts, user agent and proxy. It
 * serializes any body and deserializes the reply. On an HTTP error status it tries to read the
 * error body as the same type. The logger and request factory are optional and, once set, are used
 * by every later call.
 */
using System;
using System.IO;
using System.Net;
using System.Text;
using Newtonsoft.Json;
using System.Threading.Tasks;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Core.Services.Clearent
{
    public class ClearentAPIClient
    {
        public string APIRootURL { get; set; } = "https://gateway-sb.clearent.net";
        public string APISecretKey { get; set; }
        public string APIPublicKey { get; set; }
        public string UserAgent { get; set; }
        public IWebProxy Proxy { get; set; }
        public TimeSpan? Timeout { get; set; }
        public TimeSpan? ReadWriteTimeout { get; set; }

        private IEventLogger _eventLogger = null;
        /// <summary>
        /// When set, this supplies the HttpWebRequest for each call in place of WebRequest.Create;
        /// when null, the default creation is used.
        /// </summary>
        private IHttpWebRequestFactory _requestFactory = null;


        public ClearentAPIClient(string userAgent)
        {
            // A null argument falls back to a fixed default agent string.
            UserAgent = userAgent ?? "SPOT VELRENIA MOBILE 3.0";
        }

        public void SetEventLogger(IEventLogger eventLogger)
        {
            _eventLogger = eventLogger;
        }

        public void SetRequestFactory(IHttpWebRequestFactory requestFactory)
        {
            _requestFactory = requestFactory;
        }

        /// <summary>
        /// Returns the deserialized body, or null for an empty body, so callers must handle a null
        /// result.
        /// </summary>
        private async Task<T> ExecuteRequest<T>(string requestUrl, string requestMethod, object requestBody) where T : class
        {
            try
            {
                _eventLogger?.NotifyRequest($"{requestMethod} {requestUrl}");

                HttpWebRequest request = _requestFactory?.Create(requestUrl) ?? (HttpWebRequest)WebRequest.Create(requestUrl);
                request.Method          = requestMethod;
                request.Accept          = "application/json";
                request.ContentType     = "application/json";
                request.Headers.Add("api-key", APISecretKey);
                request.Headers.Add("public-key", APIPublicKey);
                // Unset timeouts default to 90 seconds for the whole request and 300 seconds for
                // stream reads and writes, converted to milliseconds; for example, 90 seconds
                // becomes 90000.
                request.Timeout         = (int)(Timeout         ?? TimeSpan.FromSeconds(90f )).TotalMilliseconds;
                request.ReadWriteTimeout= (int)(ReadWriteTimeout?? TimeSpan.FromSeconds(300f)).TotalMilliseconds;
                request.UserAgent       = UserAgent;
                request.Proxy           = Proxy;

                // Without a body, no request stream is opened.
                if (requestBody != null)
                {
                    // Null properties are left out of the JSON, so unset optional fields are not
                    // sent.
                    var jsonRequest = JsonConvert.SerializeObject(requestBody, new JsonSerializerSettings
                    {
                        NullValueHandling = NullValueHandling.Ignore,
                        Formatting        = Formatting.Indented
                    });

                    byte[] requestBytes = Encoding.UTF8.GetBytes(jsonRequest);

                    using (Stream dataStream = await request.GetRequestStreamAsync())
                    {
                        await dataStream.WriteAsync(requestBytes, 0, requestBytes.Length);
                    }
                }

                using (HttpWebResponse response = await request.GetResponseAsync() as HttpWebResponse)
                {
                    // Only 200 counts as success; any other status that reaches here without a
                    // WebException, such as 204, becomes a ClearentAPIException.
                    if (response.StatusCode != HttpStatusCode.OK)
                    {
                        throw new ClearentAPIException(string.Format("Error fetching data. Status code: {0}", response.StatusCode));
                    }

                    using (Stream dataStream = response.GetResponseStream())
                    using (var reader = new StreamReader(dataStream))
                    using (var json = new JsonTextReader(reader))
                    {
                        // An empty body returns null, which ErrorCheck then reports as "Data is
                        // NULL".
                        var rawResult = reader.ReadToEnd();
                        if (string.IsNullOrEmpty(rawResult))
                            return null;

                        T result = JsonConvert.DeserializeObject<T>(rawResult);
                        return result;
                    }
                }
            }
            catch (WebException webEx)
            {
                // For HTTP error statuses, the gateway's body is parsed as T so its error payload
                // reaches ErrorCheck like a normal reply; if reading or parsing fails, the
                // WebException is rethrown.
                if (webEx.Status == WebExceptionStatus.ProtocolError)
                {
                    if (webEx.Response != null)
                    {
                        try
                        {
                            using (var reader = new StreamReader((webEx.Response as HttpWebResponse).GetResponseStream()))
                            {
                                var jsonResponse = reader.ReadToEnd();
                                var result = JsonConvert.DeserializeObject<T>(jsonResponse);
                                return result;
                            }
                        }
                        catch { }
                    }
                }

                throw webEx;
            }
        }

        /// <summary>
        /// Unwraps the response envelope and returns its payload only when the payload exists and
        /// carries no Error.
        /// </summary>
        private async Task<T> ErrorCheck<T>(Func<Task<ClearentAPIResponse<T>>> func) where T : ClearentAPIPayload
        {
            ClearentAPIResponse<T> response;

            try
            {
                response = await func();
            }
            catch(Exception ex)
            {
                // Only network failures and timeouts or cancellations are wrapped, with the
                // original kept as the inner exception; anything else propagates unchanged.
                if (ex is WebException || ex is TaskCanceledException)
                {
                    throw new ClearentAPIException(ex.Message, ex);
                }
                else
                {
                    throw;
                }
            }

            var result = response?.Payload;
            if (result == null)
                throw new ClearentAPIException("Data is NULL");
            // A payload holding an Error object throws with that object's trimmed message.
            if (result.Error != null)
                throw new ClearentAPIException(result.Error.ErrorMessage?.Trim());
            return result;
        }

        /// <summary>
        /// Posts the card details to the tokens endpoint and returns the token payload, or throws
        /// ClearentAPIException on any gateway or payload error.
        /// </summary>
        public async Task<GetTokenPayload> GetToken(GetTokenParams args)
        {
            if (args == null)
            {
                throw new ArgumentNullException("Argument is required", "args");
            }

            return await ErrorCheck<GetTokenPayload>(async () =>
            {
                return await ExecuteRequest<ClearentAPIResponse<GetTokenPayload>>($"{APIRootURL}/rest/v2/tokens", "POST", args);
            });
        }
    }
}
