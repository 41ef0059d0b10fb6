/*
 * Builds the scan page from its compiled XAML and binds it to a new view model, so each page
 * instance gets its own list of scan modes.
 */
using Newtonsoft.Json.Linq;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using SPOT.App.ViewModels;
using SPOT.App.Services;
using SPOT.App.Helpers;
using SPOT.App.Models;
using SPOT.App.Views;

using Xamarin.Essentials;

namespace SPOT.App.Views.Scan
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class ScanPage : ContentPage
    {
        public ScanPage()
        {
            InitializeComponent();
            BindingContext = new ScanPageViewModel();
        }
    }
}
