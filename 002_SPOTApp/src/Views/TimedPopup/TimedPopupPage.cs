/*
 * Shows a message in a centred white box over a half-transparent black backdrop, then closes
 * itself after a set number of seconds. The constructor builds the layout and stores the delay.
 * OnAppearing starts a one-shot timer whose Elapsed handler pops the popup through the shared
 * popup navigation service. OnDisappearing stops and disposes that timer if it is still running.
 */
using System.Timers;
using Rg.Plugins.Popup.Pages;
using Rg.Plugins.Popup.Services;
using Xamarin.Forms;

namespace SPOT.App.Views.TimedPopup
{
    public class TimedPopupPage : PopupPage
    {
        System.Timers.Timer timer;
        /// <summary>
        /// True while this page is on screen; the Elapsed handler clears it so the popup is popped
        /// only once.
        /// </summary>
        bool displayed;
        double closeInterval = 1.5;


        public TimedPopupPage(string message, Color messageColor, double closeSeconds = 1.5)
        {
            StackLayout popStack = new StackLayout()
            {
                BackgroundColor = Color.White,
                Children =
                {
                    new Label()
                    {
                        Text = message,
                        FontSize = 18,
                        FontAttributes = FontAttributes.Bold,
                        TextColor = messageColor,
                        LineBreakMode = LineBreakMode.WordWrap,
                        HorizontalTextAlignment = TextAlignment.Center,
                        Margin = new Thickness(0,0,0,20)
                    }
                },
                VerticalOptions = LayoutOptions.Center,
                Margin = new Thickness(20, 20, 20, 20),
                Padding = new Thickness(30, 30, 30, 30)
            };

            this.Content = popStack;
            this.BackgroundColor = new Color(0, 0, 0, 0.5);
            // inject close time
            this.closeInterval = closeSeconds;
        }


        protected override void OnAppearing()
        {
            // Creates a timer only if none exists, so a second appearance does not start another
            // countdown.
            if (timer == null)
            {
                // Takes milliseconds, so the default 1.5 seconds gives 1500.
                timer = new System.Timers.Timer(1000 * closeInterval);
                // With AutoReset off, the timer fires once and then stops.
                timer.AutoReset = false;
                timer.Elapsed += async (object s, ElapsedEventArgs e) =>
                {
                    if (displayed)
                    {
                        displayed = false;
                        await PopupNavigation.Instance.PopAsync(true);
                    }
                };
                displayed = true;
                timer.Start();
            }

            base.OnAppearing();
        }


        protected override void OnDisappearing()
        {
            // Runs only while the timer is still counting, as when the popup closes before the
            // delay ends.
            if (timer?.Enabled ?? false)
            {
                timer.Stop();
                timer.Dispose();
                timer = null;
            }
            base.OnDisappearing();
        }
    }
}
