/*
 * Two enums: the field a locker bank list filters on, and the list's source.
 */
namespace SPOT.Mobile.Client.Android.UI.LockerDrop.SelectBank
{
    public enum LockerBankFilter
    {
        Address,
        Name
    }

    public enum LockerSelectBankList
    {
        Location,
        Recent
    }
}
