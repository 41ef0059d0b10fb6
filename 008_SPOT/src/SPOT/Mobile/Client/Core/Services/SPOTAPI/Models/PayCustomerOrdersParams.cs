/*
 * Payment request for a store: an amount, with the orders named in OrderIDList, which is one
 * string rather than a list, plus context and origin text.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class PayCustomerOrdersParams
    {
        public Guid StoreID { get; set; }
        public string OrderIDList { get; set; }
        public decimal Amount { get; set; }
        public string Context { get; set; }
        public string Origin { get; set; }
    }
}
