/*
 * Carries a gift card's display data; balance and activation time are kept as strings, not numbers
 * or dates.
 */
namespace SPOT.Mobile.Client.Core.UI.GiftCard.Models
{
    public class GiftCardModel
    {
        public string AccountInfo { get; set; }

        public string Balance { get; set; }

        public string ActivationDateTime { get; set; }

        public string GiftCardBarcode { get; set; }
    }
}
