/*
 * Holds the credentials and session identifiers for a login: account, user name, password, PIN,
 * session, device key and device description.
 */
namespace SPOT.App.Core
{
    public class LoginInfo
    {
        public string AccountKey { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public string LoginPin { get; set; }
        public string SessionID { get; set; }
        public string DeviceKey { get; set; }
        public string DeviceInfo { get; set; }
    }
}
