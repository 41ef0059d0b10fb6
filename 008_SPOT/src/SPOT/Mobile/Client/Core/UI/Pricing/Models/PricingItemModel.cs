namespace SPOT.Mobile.Client.Core.UI.Pricing.Models
{
    public class PricingItemModel
    {
        /// <summary>
        /// Item description.
        /// </summary>
        public string Item { get; set; }

        /// <summary>
        /// Item base price.
        /// </summary>
        public decimal Price { get; set; }

        /// <summary>
        /// Item price for price category A.
        /// </summary>
        public decimal PriceA { get; set; }

        /// <summary>
        /// Item price for price category B.
        /// </summary>
        public decimal PriceB { get; set; }

        /// <summary>
        /// Item price for price category C.
        /// </summary>
        public decimal PriceC { get; set; }

        /// <summary>
        /// Item price for price category D.
        /// </summary>
        public decimal PriceD { get; set; }

        /// <summary>
        /// Item price for price category E.
        /// </summary>
        public decimal PriceE { get; set; }

        /// <summary>
        /// PricingItemModel.
        /// </summary>
        /// <param name="item">Item description.</param>
        /// <param name="price">Item base price.</param>
        /// <param name="priceA">Item price for price category A.</param>
        /// <param name="priceB">Item price for price category B.</param>
        /// <param name="priceC">Item price for price category C.</param>
        /// <param name="priceD">Item price for price category D.</param>
        /// <param name="priceE">Item price for price category E.</param>
        public PricingItemModel(
            string item,
            decimal price,
            decimal priceA,
            decimal priceB,
            decimal priceC,
            decimal priceD,
            decimal priceE)
        {
            Item = item;
            Price = price;
            PriceA = priceA;
            PriceB = priceB;
            PriceC = priceC;
            PriceD = priceD;
            PriceE = priceE;
        }
    }
}
