/*
 * Holds the data for one non-header row of a route list: its order, visit date and times, route
 * and suspension flags, fee and rush surcharge, and whether it is selected.
 */
namespace SPOT.Mobile.Client.Android.UI.Route.Model
{
    public class ListRowItem : IListRowItem
    {
        public override int ID { get; set;}
        /// <summary>
        /// Always reports false, and there is no setter, so an instance of this type can never be
        /// marked as a header.
        /// </summary>
        public override bool isHeader
        {
            get { return false; }
        }

        public int Ordinal { get; set; }
        public string Date { get; set; }
        public string TimeVisit { get; set; }
        public string TimeRange { get; set; }
        public bool InRoute { get; set; }
        public bool Suspended { get; set; }
        public int Scheduled { get; set; }
        public bool EnRoute { get; set; }
        public decimal ServiceFee { get; set; }
        public bool IsRush { get; set; }
        public string RushCaption { get; set; }
        public decimal RushSurcharge { get; set; }
        public bool Selected {get;set;}
    }
}
