/*
 * Turns raw card details into a card token by sending them to a payment processor that is chosen
 * by name; only Clearent is handled. GetToken picks the route and reports through the handler,
 * passing null when the processor is not recognised or no token comes back. GetClearentToken
 * copies the card fields into the Clearent client's request and maps the returned token into this
 * service's own CreditCardToken type.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services.Clearent;
using System;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Core.Services
{
    public class CreditCardService
    {
        private readonly ILog _log;
        private readonly ClearentAPIClient _clearentAPIClient;

        public CreditCardService(ClearentAPIClient _clearentAPIClient, ILog log)
        {
            this._clearentAPIClient = _clearentAPIClient;
            _log = log;
        }

        public async Task GetToken(string processor, CreditCardTokenArgs tokenArgs, Action<CreditCardToken> handler)
        {
            // This is a case-insensitive prefix match, so "Clearent" and "clearent-test" both
            // route to Clearent. A null processor makes ?. yield null, and ?? turns that into
            // false.
            if (processor?.StartsWith("Clearent", StringComparison.InvariantCultureIgnoreCase) ?? false)
            {
                var token = await GetClearentToken(tokenArgs);
                handler?.Invoke(token);
            }
            else
            {
                // Unsupported processors still get a handler call, with null, so callers must
                // treat null as "no token".
                handler?.Invoke(null);
            }
        }

        private async Task<CreditCardToken> GetClearentToken(CreditCardTokenArgs tokenArgs)
        {
            var p = new GetTokenParams
            {
                CardNumber = tokenArgs.CardNumber,
                CardType = tokenArgs.CardType,
                CardCSC = tokenArgs.CardCSC,
                ExpiryMonth = tokenArgs.ExpiryMonth,
                ExpiryYear = tokenArgs.ExpiryYear
            };

            // Exceptions from the client are not caught here, so they propagate through GetToken
            // and the handler is never invoked.
            var response = await this._clearentAPIClient.GetToken(p);
            var token = response?.Token;
            // Both a null response and a response without a token end up here as null.
            if(token is null)
            {
                return null;
            }

            return new CreditCardToken
            {
                TokenId = token.TokenId,
                CardType = token.CardType,
                Last4Digits = token.Last4Digits,
                ExpireDate = token.ExpireDate
            };
        }
    }

    /// <summary>
    /// These card details are copied field by field into GetTokenParams; the expiry month and year
    /// are plain ints passed on unchanged.
    /// </summary>
    public class CreditCardTokenArgs
    {
        public string CardNumber { get; set; }
        public string CardType { get; set; }
        public string CardCSC { get; set; }
        public int ExpiryMonth { get; set; }
        public int ExpiryYear { get; set; }
    }

    public class CreditCardToken
    {
        public string TokenId { get; set; }
        public string CardType { get; set; }
        public string Last4Digits { get; set; }
        public string ExpireDate { get; set; }
    }
}
