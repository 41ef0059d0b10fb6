using SPOT.Mobile.Client.Core.UI.Address.Models;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Models
{
    public class SignUpBillingInfoModel
    {
        public AddressModel BillingAddress { get; set; }
        
        public AddressModel DeliveryAddress { get; set; }
        
        public AddressModel PrimaryAddress { get; set; }

        public string BuildingName { get; set; }

        public string Notes { get; set; }

        public string CardToken { get; set; }

        public string CardNumber { get; set; }

        public string CardExpiration { get; set; }

        public string PostalCode { get; set; }

        public string LockerPin { get; set; }

        public bool TextNotification { get; set; }
        public Common.Enums.RouteServiceType RouteService { get; set; }
    }
}
