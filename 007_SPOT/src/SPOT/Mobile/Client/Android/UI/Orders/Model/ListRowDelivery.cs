/*
 * Row with no data beyond the inherited store id; it reports the DeliveryRequest kind.
 */
using System;

namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public class ListRowDelivery : IListRowItem
    {
        public override ListRowType Type => ListRowType.DeliveryRequest;
    }
}
