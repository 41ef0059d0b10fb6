/*
 * Reply implementing ISPOTAPIReturnObject; it repeats the email, IP and send-flag fields of
 * PasswordReminderArgs and adds RememberKey.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class PasswordReminderReturnObject : ISPOTAPIReturnObject
	{
		public string EmailAddress { get; set; }
		public string IPAddress { get; set; }
		public string RememberKey { get; set; }
		public bool SendEmail { get; set; }
    }
}
