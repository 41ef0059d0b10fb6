/*
 * Holds one string, a locker number, with no other data or behavior.
 */
namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    public class LockerIdNotificationModel
    {
        public string LockerNumber { get; set; }
    }

}
