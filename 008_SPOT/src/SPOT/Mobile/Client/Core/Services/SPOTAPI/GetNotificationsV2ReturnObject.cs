/*
 * Groups the notification methods and notification types from one V2 notifications response into a
 * single ISPOTAPIReturnObject result.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI
{
    public class GetNotificationsV2ReturnObject : ISPOTAPIReturnObject
    {
        public List<NotificationMethod> NotificationMethods { get; set; }

        public List<NotificationType> NotificationTypes { get; set; }
    }
}
