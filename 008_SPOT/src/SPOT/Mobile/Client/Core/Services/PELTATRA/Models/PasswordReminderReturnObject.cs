using SPOT.Mobile.Client.Core.Services.PELTATRA;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class PasswordReminderReturnObject : ISPOTAPIReturnObject
	{
		public string EmailAddress { get; set; }
		public string IPAddress { get; set; }
		public string RememberKey { get; set; }
		public bool SendEmail { get; set; }
    }
}
