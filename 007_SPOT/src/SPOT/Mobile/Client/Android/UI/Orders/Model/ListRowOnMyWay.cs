/*
 * Row reporting the OnMyWay kind; the ready-for-pickup fragment adds one for each store that
 * qualifies.
 */
using System;

namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public class ListRowOnMyWay : IListRowItem
    {
        public override ListRowType Type => ListRowType.OnMyWay;
    }
}
