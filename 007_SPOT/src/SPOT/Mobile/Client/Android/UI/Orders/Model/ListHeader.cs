/*
 * Holds the captions for the invoice number, date and price columns of an order list header.
 */
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public class ListHeader
    {
        public string InvoiceNumberName { get; set; }
        
        public string DateName { get; set; }
        
        public string PriceName { get; set; }
    }
}
