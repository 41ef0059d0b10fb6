/*
 * Groups the data for a notification settings list: loading flag, full and selected notification
 * lists, per-method titles and edit mode.
 */
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Android.UI.Profile.Model
{
    public class ProfileNotificationGroupListModel
    {
        public bool IsLoadedNotifications { get; set; }
        public List<NotificationModel> Notifications { get; set; }
        public List<NotificationModel> SelectedNotifications { get; set; }
        public Dictionary<string, string> MethodTitle { get; set; }
        public bool EditMode { get; set; }
    }
}
