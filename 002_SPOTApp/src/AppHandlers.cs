/*
 * Implements IAppHandlers on top of Xamarin.Forms and Rg.Plugins.Popup. Message dialogs are pushed
 * onto the popup stack. Item selection either installs a new navigation root in the master-detail
 * page's Detail or pushes onto the existing Detail stack. The modal wait is handed back as an
 * IDisposable, and relogin replaces the application's main page with a login page.
 */
using SPOT.App.Core;
using SPOT.App.Views;
using SPOT.App.Views.LoginPage;
using SPOT.App.Views.MessagePopup;
using SPOT.App.Views.ModalWait;
using Rg.Plugins.Popup.Services;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading.Tasks;
using Xamarin.Forms;

namespace SPOT.App
{
    public class AppHandlers : IAppHandlers
    {
        #region Implementations

        public async Task DisplayMessageAsync(string caption, string message, IEnumerable<PopupAction> actions, bool isAlert = false)
        {
            var v = new MessagePopupPage(caption, message, actions, isAlert);
            await PopupNavigation.Instance.PushAsync(v);
        }

        public async Task DisplayInfoMessageAsync(string caption, string message, IEnumerable<PopupAction> actions)
        {
            var v = new MessagePopupInfoPage(caption, message, actions);
            await PopupNavigation.Instance.PushAsync(v);
        }

        public async Task SelectItemAsync(MasterDetailPage masterPage, string title, string listTitle, IEnumerable<SelectionItem> items, Func<string, Task> handler, 
            bool isRoot = false, Func<bool> backHandler = null, Action hideHandler = null)
        {
            // A root selection replaces Detail outright, discarding its navigation history;
            // otherwise the page is pushed, so back navigation returns to the current page.
            if (isRoot)
            {
                var navPage = new NavigationPage(new ItemsPage(masterPage, title, listTitle, items, handler, backHandler, hideHandler));
                masterPage.Detail = navPage;
            }
            else
            {
                var page = new ItemsPage(masterPage, title, listTitle, items, handler, backHandler, hideHandler);
                // Needs masterPage.Detail to already hold a page, since its Navigation is used.
                await masterPage.Detail.Navigation.PushAsync(page);
            }
        }

        /// <summary>
        /// Explicit interface implementation, so it is reachable only through IAppHandlers; the
        /// wrapper is returned only after InitAsync completes.
        /// </summary>
        async Task<IDisposable> IAppHandlers.DisplayModalWaitAsync(string message)
        {
            var v = new ModalWaitWrapper();
            await v.InitAsync(message, Xamarin.Forms.Color.Black, false);
            return v;
        }

        public async Task ReloginAsync()
        {
            await Task.Delay(200);
            // Assigning MainPage drops the entire current page tree, including the master-detail
            // page.
            Application.Current.MainPage = new LoginPage(false);
        }

        #endregion
    }
}
