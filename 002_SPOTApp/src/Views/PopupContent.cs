using System.Linq;
using System.Threading.Tasks;
using Xamarin.Forms;

namespace SPOT.App.Views
{
    /// <summary>
    /// Shows a view on a page of its own above the current page of the app's shell, until it is dismissed or popped.
    /// </summary>
    public class PopupContent
    {
        ContentPage page;
        MasterDetailPage masterPage;

        public bool IsFullScreen { get; set; } = true;

        public async Task PresentAsync(MasterDetailPage masterPage, View content)
        {
            this.masterPage = masterPage;
            page = new ContentPage
            {
                BackgroundColor = IsFullScreen ? Color.White : new Color(0, 0, 0, 0.5),
                Content = IsFullScreen ? content : new Frame
                {
                    Content = content,
                    BackgroundColor = (Color)Application.Current.Resources["PrimaryColor"],
                    Margin = new Thickness(20),
                    VerticalOptions = LayoutOptions.Center
                }
            };
            NavigationPage.SetHasNavigationBar(page, IsFullScreen);
            await masterPage.Detail.Navigation.PushAsync(page);
        }

        public async Task DismissAsync()
        {
            var navigation = masterPage?.Detail.Navigation;
            if (page == null || navigation == null || !navigation.NavigationStack.Contains(page))
                return;
            if (navigation.NavigationStack[navigation.NavigationStack.Count - 1] == page)
                await navigation.PopAsync();
            else
                navigation.RemovePage(page);
        }
    }
}
