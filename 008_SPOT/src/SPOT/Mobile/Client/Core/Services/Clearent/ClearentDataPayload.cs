/*
 * Defines the JSON shapes sent to and received from the Clearent gateway, mapped through
 * Newtonsoft.Json property names. Each response envelope carries a typed payload derived from
 * ClearentAPIPayload, whose Error field ErrorCheck inspects. GetTokenParams is the request body
 * for tokenizing a card, and GetTokenPayload carries the resulting Token.
 */
using Newtonsoft.Json;

namespace SPOT.Mobile.Client.Core.Services.Clearent
{
    public class ClearentAPIPayload
    {
        [JsonProperty(PropertyName = "error")]
        public Error Error { get; set; }

        [JsonProperty(PropertyName = "payloadType")]
        public string Type { get; set; }

    }

    public class ClearentAPIResponse
    {
        [JsonProperty(PropertyName = "code")]
        public string Code { get; set; }

        [JsonProperty(PropertyName = "status")]
        public string Status { get; set; }

        [JsonProperty(PropertyName = "exchange-id")]
        public string ExchangeId { get; set; }

    }

    /// <summary>
    /// Restricting T to ClearentAPIPayload lets ErrorCheck reach the Error field on any payload
    /// type.
    /// </summary>
    public class ClearentAPIResponse<T> : ClearentAPIResponse where T: ClearentAPIPayload
    {
        [JsonProperty(PropertyName="payload")]
        public T Payload { get; set; }
    }

    public class Error
    {
        [JsonProperty(PropertyName = "error-message")]
        public string ErrorMessage { get; set; }

        [JsonProperty(PropertyName = "result-code")]
        public string ResultCode { get; set; }
    }

    public class Token
    {
        [JsonProperty(PropertyName = "token-id")]
        public string TokenId { get; set; }

        [JsonProperty(PropertyName = "status")]
        public string Status { get; set; }

        [JsonProperty(PropertyName = "card-type")]
        public string CardType { get; set; }

        [JsonProperty(PropertyName = "last-four-digits")]
        public string Last4Digits { get; set; }

        [JsonProperty(PropertyName = "exp-date")]
        public string ExpireDate { get; set; }
    }

    public class GetTokenParams
    { 
        [JsonProperty(PropertyName = "card")]
        public string CardNumber { get; set; }

        [JsonProperty(PropertyName = "card-type")]
        public string CardType { get; set; }

        [JsonProperty(PropertyName = "csc")]
        public string CardCSC { get; set; }
        
        /// <summary>
        /// Month and year are not serialized separately; ExpiryDate combines them into exp-date.
        /// </summary>
        [JsonIgnore]
        public int ExpiryMonth { get; set; }

        [JsonIgnore]
        public int ExpiryYear { get; set; }

        [JsonProperty(PropertyName = "exp-date")]
        public string ExpiryDate { get { return ExpiryMonth.ToString().PadLeft(2, '0') + ExpiryYear.ToString().Substring(2); } }
    }

    public class GetTokenPayload : ClearentAPIPayload
    { 
        [JsonProperty(PropertyName = "tokenResponse")]
        public Token Token { get; set; }
    }
}
