/*
 * Sets up a Xamarin.Forms page from a license model, applying title settings before binding the
 * model.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace SPOT.App.Views.Licensing
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class LicenseInfoPage : ContentPage
    {
        public LicenseInfoPage(LicenseInfoPageModel model)
        {
            // Must run first, because it creates TitleFrame and LicenseInfoList from the XAML.
            InitializeComponent();

            TitleFrame.IsVisible = model.TitleVisible;

            Title = model.Title;

            LicenseInfoList.Behaviors.Add(new AutoSizeBehavior());

            BindingContext = model;
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            // Runs on every appearance, so the navigation bar is shown again each time.
            NavigationPage.SetHasNavigationBar(this, true);
        }
    }
}
