using SPOT.Mobile.Client.Core.UI.Address.Models;

namespace SPOT.Mobile.Client.Android.UI.Franchise
{
    public class FranchiseStoreItemViewModel
    {
        public string StoreName { get; set; }
        public string Contact { get; set; }
        public AddressModel Address { get; set; }
        public string Phone { get; set; }
        public string[] Description { get; set; }
        public double? Distance { get; set; }
        public bool Selected { get; set; }
    }
}
