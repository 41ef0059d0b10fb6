using System.Collections.Generic;

namespace SPOT.Mobile.Client.Android.UI.Route.Model
{
    public class ListRowContainer : IListRowItem
    {
        public override int ID { get; set; }
        public override bool isHeader
        {
            get { return true; }
        }

        public string RoutePickupGroupName { get; set; }
        public bool HideSection { get; set; }
        public List<ListRowItem> Items { get; set; } = new List<ListRowItem>();
    }
}
