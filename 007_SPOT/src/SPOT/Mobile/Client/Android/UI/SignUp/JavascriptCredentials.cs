/*
 * Holds the email and password read from the sign-up page's hidden fields.
 */
namespace SPOT.Mobile.Client.Android.UI.SignUp
{
	public class JavascriptCredentials
	{
		public string Email { get; set; }
		public string Password { get; set; }
	}
}
