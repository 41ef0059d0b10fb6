/*
 * Row kinds in the orders list; None is zero and marks an untyped row.
 */
namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public enum ListRowType
    {
        None,
        Header,
        OnMyWay,
        DeliveryRequest,
        LockerInfo
    }
}
