/*
 * Carries login input as a user and password, or as an auth provider and token; nothing here
 * requires either pair.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class LoginArgs
    {
        public string User { get; set; }
        public string Password { get; set; }
        public string AuthProvider { get; set; }
        public string AuthToken { get; set; }
	}
}
