/*
 * Invoice row of the order list, reporting the None kind; the fragments fill Date from a timestamp
 * specific to each tab, already formatted as text.
 */
using System;

namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public class ListRowItem : IListRowItem
    {
        public override ListRowType Type => ListRowType.None;

        public Guid InvoiceID { get; set; }
                         
        public string InvoiceNumber { get; set; }
        
        public string Date { get; set; }
        
        public string Price { get; set; }
        
        public int CurrentStatusID { get; set; }
        
        public int PcsCount { get; set; }
    }
}
