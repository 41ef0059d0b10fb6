/*
 * One notification switch row: its identifying group and method names, display text and on/off
 * state.
 */
namespace SPOT.Mobile.Client.Android.UI.Profile.Model
{
    public class ProfileNotificationModel
    {
        public string GroupName { get; set; }
        public string MethodName { get; set; }
        public string MethodDisplayName { get; set; }
        public string MethodDescription { get; set; }
        public string Name { get; set; }
        public string Title { get; set; }
        public bool Value { get; set; }
    }
}
