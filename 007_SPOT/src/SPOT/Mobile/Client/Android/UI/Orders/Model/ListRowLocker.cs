/*
 * Row holding the locker bank, number and PIN as text, reporting the LockerInfo row kind.
 */
namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public class ListRowLocker : IListRowItem
    {
        public string LockerBank { get; set; }
        
        public string LockerNumber { get; set; }
        
        public string LockerPIN { get; set; }
        
        public override ListRowType Type => ListRowType.LockerInfo;
    }
}
