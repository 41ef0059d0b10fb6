using Xamarin.Forms;

namespace SPOT.App.Views.Licensing
{
    public partial class LicensePage
    {
        public partial class LicenseRowInfoModel
        {
            Color licenseTitleColor;
            Color licenseTextColor;
            Color arrowColor;
        }
    }
}
