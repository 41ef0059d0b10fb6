/*
 * List row carrying only a name; it reports the Header row kind.
 */
namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public class ListRowContainer : IListRowItem
    {
        public override ListRowType Type => ListRowType.Header;

        public string Name { get; set; }
    }
}
