using SPOT.Mobile.Client.Core.Common.Enums;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Models
{
    public class SignUpServiceSelectorModel
    {
        public CleaningServiceType CleaningServiceType { get; set; }
    }
}
