/*
 * Shows a blocking wait overlay with a spinner in the app's primary color and an optional centred
 * label, on a faintly dimmed backdrop that ignores taps. When the label text is null or empty, the
 * label is hidden and the card becomes transparent, leaving just the spinner. Passing
 * disableIndicator stops and hides the spinner instead.
 */
using Rg.Plugins.Popup.Pages;
using Rg.Plugins.Popup.Services;
using Xamarin.Forms;

namespace SPOT.App.Views.ModalWait
{
    public class ModalWaitPage : PopupPage
    {
        private bool HadNavigationBar;

        public ModalWaitPage(string labelText, Color labelColor, bool disableIndicator = false)
        {
            var activityColor = (Color) Application.Current.Resources["PrimaryColor"];

            var hasLabel = !string.IsNullOrEmpty(labelText);

            Content = new StackLayout
            {
                Children =
                {
                        new ActivityIndicator { IsRunning = !disableIndicator, Color=activityColor, IsVisible=!disableIndicator },
                        new Label
                        {
                            Text = labelText,
                            FontSize = 18,
                            FontAttributes = FontAttributes.Bold,
                            TextColor = labelColor,
                            HorizontalTextAlignment = TextAlignment.Center,
                            Margin = new Thickness(0, 0, 0, 20),
                            IsVisible = hasLabel,
                        }
                },
                VerticalOptions = LayoutOptions.Center,
                BackgroundColor = hasLabel ? Color.White : BackgroundColor = Color.Transparent,
                Margin = new Thickness(20, 20, 20, 20),
                Padding = new Thickness(30, 30, 30, 30)
            };

            BackgroundColor = new Color(0, 0, 0, 0.3);
        }

        protected override bool OnBackgroundClicked()
        {
            return false;
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            HadNavigationBar = NavigationPage.GetHasNavigationBar(this);
            // The navigation bar is hidden while the overlay is shown, and its previous state is
            // read into HadNavigationBar first.
            NavigationPage.SetHasNavigationBar(this, false);
        }

        protected override void OnDisappearing()
        {
            base.OnDisappearing();
        }
    }
}
