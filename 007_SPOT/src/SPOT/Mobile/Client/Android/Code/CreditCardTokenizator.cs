/*
 * Replaces the numbers of newly entered credit cards with processor tokens, editing the given
 * CreditCardModel objects in place. Tokenization runs when the customer-connect settings fetched
 * from the API report EnableTokens as "1", or when the local TokenizationEnabled setting is on.
 * The processor name then comes from the credit card settings, and each new card is sent to the
 * credit card service in turn. Service calls report their results through callbacks, which these
 * helpers capture into locals before returning them.
 */
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.Code
{
    public class CreditCardTokenizator
    {
        protected static VELRENIAApp VELRENIAApp => AndroidApp.VELRENIAApp;
        protected static AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Only cards flagged IsNewCard with a non-empty number are sent, so existing or already
        /// tokenized cards are left alone. Cards are processed one after another, and each call is
        /// awaited before the next starts.
        /// </summary>
        public async Task ProcessCards(List<CreditCardModel> creditCards)
        {
            if (IsCreditCardTokensEnabled())
            {
                CreditCardModel[] newCreditCrads = creditCards.Where(c => c.IsNewCard && !string.IsNullOrEmpty(c.CardNumber)).ToArray();
                if (newCreditCrads.Any())
                {
                    string processorName = await GetCreditCardProcessorName();
                    foreach (CreditCardModel newCreditCrad in newCreditCrads)
                    {
                        CreditCardTokenArgs args = new CreditCardTokenArgs
                        {
                            CardNumber = newCreditCrad.CardNumber,
                            ExpiryMonth = newCreditCrad.GetExpiryMonth(),
                            ExpiryYear = newCreditCrad.GetExpiryYear()
                        };

                        await VELRENIAApp.Services.CreditCard.GetToken(
                            processorName,
                            args,
                            (token) =>
                            {
                                //Update newCreditCrad with tokenized data
                                if (token != null)
                                {
                                    // The stored number becomes a display label built from card
                                    // type and last four digits, for example "Visa *1234". The
                                    // real number is replaced by the token id. A null token leaves
                                    // the card unchanged.
                                    newCreditCrad.CardNumber = token.CardType + " *" + token.Last4Digits;
                                    newCreditCrad.CardToken = token.TokenId;
                                    newCreditCrad.CardIsToken = true;
                                }
                            }
                        );
                    }
                }
            }
        }

        private async Task<string> GetCreditCardProcessorName()
        {
            // Yields null when the settings callback delivers null, and that null is passed on to
            // GetToken as the processor name.
            return (await GetCreditCardSettings())?.ProcessorName;
        }

        private bool IsCreditCardTokensEnabled()
        {
            // This check is not async, so it waits synchronously for the API-only settings fetch
            // run on the thread pool. Either the remote flag or the local setting is enough to
            // enable tokens.
            GetSettingsReturnObject_CreditCardsSetting creditsSetting = Task.Run(async () => (await GetCustomerConnectSettings())?.CreditCards).GetAwaiter().GetResult();

            if (creditsSetting?.EnableTokens == "1" || Settings.System.CreditCard.TokenizationEnabled.Value)
            {
                return true;
            }

            return false;
        }

        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
        {
            // Stays null if the callback never runs or receives a response without
            // CustomerConnectSettings.
            GetSettingsReturnObject_CustomerConnectSettings settings = null;
            await VELRENIAApp.Services.Customer.GetSettings((response) =>
            {
                settings = response?.CustomerConnectSettings;
            }, CachePolicy.UseApiOnly);

            return settings;
        }

        private async Task<GetCreditCardSettingsReturnObject> GetCreditCardSettings()
        {
            GetCreditCardSettingsReturnObject creditCardSettings = null;
            // Reads with BackgroundRefreshCache, while the enable flag above is read with
            // UseApiOnly. The result is null if the callback is not invoked.
            await VELRENIAApp.Services.Customer.GetCreditCardSettings((response) =>
            {
                creditCardSettings = response;
            }, CachePolicy.BackgroundRefreshCache);

            return creditCardSettings;
        }
    }
}
