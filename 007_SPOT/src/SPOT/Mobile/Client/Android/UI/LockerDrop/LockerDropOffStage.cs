/*
 * Names the locker drop-off stages; LockerUnit is the zero default.
 */
namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    public enum LockerDropOffStage
    {
        LockerUnit,
        Confirmation
    }
}
