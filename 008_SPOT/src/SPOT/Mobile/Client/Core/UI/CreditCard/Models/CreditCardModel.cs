using System;
using SPOT.Mobile.Client.Core.Common;

namespace SPOT.Mobile.Client.Core.UI.CreditCard.Models
{
    public class CreditCardModel
    {
        public string CardId { get; set; }

        public string CardInfo { get; set; }

        public string CardExpiration { get; set; }

        public string FormattedCardExpiration { get; set; }

        public string CardToken { get; set; }

        public string CardNumber { get; set; }

        public string CardUsage { get; set; }

        public bool CardDisabled { get; set; }

        public int CardOrdinal { get; set; }

        public string PostalCode { get; set; }

        /// <summary>
        /// Notifies if this card is a new card or an existing one. New cards
        /// get send to the service in the SaveCustomerArgs_CreditCardsToSaveItem
        /// property, existing ones in SaveCustomerArgs_CreditCard.
        /// </summary>
        public bool IsNewCard { get; set; } = false;

        /// <summary>
        /// If true then this card is marked for deletion and will be processed on
        /// save by sending it in the SaveCustomerArgs_CreditCard.MarkDeleted property.
        /// </summary>
        public bool MarkDeleted { get; set; }

        public bool CardIsToken { get; set; }

        public bool SetPrimary { get; set; }

        public static CreditCardModel Create(CreditCardModel creditCard)
        {
            if (creditCard == null)
                throw new ArgumentNullException(nameof(creditCard));

            return new CreditCardModel
            {
                CardId = creditCard.CardId,
                CardInfo = creditCard.CardInfo,
                CardExpiration = creditCard.CardExpiration,
                FormattedCardExpiration = creditCard.FormattedCardExpiration,
                CardToken = creditCard.CardToken,
                CardNumber = creditCard.CardNumber,
                CardUsage = creditCard.CardUsage,
                CardDisabled = creditCard.CardDisabled,
                CardOrdinal = creditCard.CardOrdinal,
                CardIsToken = creditCard.CardIsToken,
                IsNewCard = creditCard.IsNewCard,
                MarkDeleted = creditCard.MarkDeleted,
                PostalCode = creditCard.PostalCode,
                SetPrimary = creditCard.SetPrimary
            };
        }

        /// <summary>
        /// Called when we need to know, if cached card expiration date is valid.
        /// </summary>
        public bool IsExpired() => !ValidateHelper.CCExpiration(CardExpiration);

        /// <summary>
        /// Called when we need to know, if card going to expire soon.
        /// </summary>
        public bool IsAboutToExpire() => !ValidateHelper.CCExpiration(CardExpiration, true);

        /// <summary>
        /// Get month from cached card expiration date.
        /// </summary>
        /// <returns>Month int value.</returns>
        public int GetExpiryMonth() => GetExpiryMonth(CardExpiration);

        /// <summary>
        /// Get year from cached card expiration date.
        /// </summary>
        /// <returns>Year int value.</returns>
        public int GetExpiryYear() => GetExpiryYear(CardExpiration);

        /// <summary>
        /// Get month from parameter card expiration date.
        /// </summary>
        /// <returns>Month int value.</returns>
        public static int GetExpiryMonth(string cardExpiration)
        {
            if (!string.IsNullOrEmpty(cardExpiration))
            {
                var date = cardExpiration.Split('/');

                if (date != null && date.Length > 0 && int.TryParse(date[0], out int month))
                    return month;
            }
            return 0;
        }

        /// <summary>
        /// Get year from parameter card expiration date.
        /// </summary>
        /// <returns>Year int value.</returns>
        public static int GetExpiryYear(string cardExpiration)
        {
            if (!string.IsNullOrEmpty(cardExpiration))
            {
                var date = cardExpiration.Split('/');

                if (date != null && date.Length > 1 && int.TryParse(date[1], out int year))
                    return 2000 + year;
            }
            return 0;
        }
    }
}
