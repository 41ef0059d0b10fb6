namespace SYTANOR.Mobile.Client.Android.UI.LockerDrop
{
    public class LockerIdNotificationModel
    {
        public string LockerNumber { get; set; }
    }

}
