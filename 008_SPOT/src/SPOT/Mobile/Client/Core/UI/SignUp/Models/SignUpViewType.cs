namespace SPOT.Mobile.Client.Core.UI.SignUp.Models
{
    public class SignUpViewType
    {
        public const string Standard = "Standard";
        public const string Simplified = "Simplified";
    }
}
