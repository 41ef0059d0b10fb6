/*
 * Holds a gift card number for the add form, limited by attributes to a required, 6 to 30
 * character, digits-only string.
 */
using System.ComponentModel.DataAnnotations;
using SPOT.Mobile.Client.Core.Common.Validation;

namespace SPOT.Mobile.Client.Core.UI.GiftCard.Models
{
    public class AddGiftCardModel
    {
        [NotDefaultValueRequired(ErrorMessage = "GiftCardNumber_Error_Required")]
        [StringLength(30, MinimumLength = 6, ErrorMessage = "GiftCardNumber_Error_Length")]
        [RegularExpression("^[0-9]*$", ErrorMessage = "GiftCardNumber_Error_Invalid")]
        public string Number { get; set; }

        public AddGiftCardModel()
        {
        }

        /// <summary>
        /// The constructor does not validate the number it is given.
        /// </summary>
        public AddGiftCardModel(string giftCardNumber)
        {
            Number = giftCardNumber;
        }
    }
}
