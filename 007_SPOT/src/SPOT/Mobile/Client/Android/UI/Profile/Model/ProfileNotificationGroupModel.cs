/*
 * Header entry for a group of notification rows.
 */
namespace SPOT.Mobile.Client.Android.UI.Profile.Model
{
    public class ProfileNotificationGroupModel
    {
        public string Title { get; set; }
        public string Description { get; set; }
    }
}
