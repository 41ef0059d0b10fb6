/*
 * Models the notifications list response: the response is itself a list of items. Each item pairs
 * a notification type (ID, name, abbreviation, description) with a method (ID, name, abbreviation,
 * description) and carries two flags, DefaultValue and DisplayOnWeb.
 */
using System;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetNotificationsListReturnObject : System.Collections.Generic.List<GetNotificationsListReturnObjectItem>, ISPOTAPIReturnObject
    {
    }
    public class GetNotificationsListReturnObjectItem
    {
        public Guid TypeID { get; set; }

        public string Name { get; set; }

        public string Abbreviation { get; set; }

        public string Description { get; set; }

        public Guid MethodID { get; set; }

        public string MethodName { get; set; }

        public string MethodAbbreviation { get; set; }

        public string MethodDescription { get; set; }

        public bool DefaultValue { get; set; }

        public bool DisplayOnWeb { get; set; }
    }
}
