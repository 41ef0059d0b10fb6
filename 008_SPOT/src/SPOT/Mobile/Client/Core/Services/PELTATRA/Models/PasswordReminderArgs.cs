using SPOT.Mobile.Client.Core.Services.PELTATRA;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class PasswordReminderArgs
	{
		public string EmailAddress { get; set; }
		public string IPAddress { get; set; }
		public string ResetFinishURL { get; set; }
		public bool SendEmail { get; set; }
    }
}
