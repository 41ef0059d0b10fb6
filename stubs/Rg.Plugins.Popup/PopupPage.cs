// Stand-in for Rg.Plugins.Popup.Pages.PopupPage (Rg.Plugins.Popup, not served here): a Forms ContentPage shown above the app's pages.
using Xamarin.Forms;

namespace Rg.Plugins.Popup.Pages
{
    public class PopupPage : ContentPage
    {
        /// <summary>Whether a tap on the background closes the popup.</summary>
        protected virtual bool OnBackgroundClicked() => true;
    }
}
