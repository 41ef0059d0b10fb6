using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SPOT.App.Core;
using SPOT.App.Views.HSL;
using SPOT.App.Views.Inventory;
using SPOT.App.Views.Licensing;
using SPOT.App.Views.PIN;
using SPOT.App.Views.Scan;
using SPOT.App.Views.Settings;
using Xamarin.Forms;

namespace SPOT.App.Views
{
    public enum MainPageItem
    {
        Rack,
        ProcessStep,
        Inventory,
        HSLPhoto,
        ChangeStore,
        Settings,
        About,
        RevokeLicense,
        Logout
    }

    /// <summary>
    /// The app's shell after login: licence, PIN and store come first, then the menu of actions.
    /// </summary>
    public class MainPage : MasterDetailPage
    {
        readonly ListView MenuList;

        public MainPage()
        {
            MenuList = new ListView { ItemsSource = MenuItems() };
            MenuList.ItemTemplate = new DataTemplate(() =>
            {
                var cell = new TextCell();
                cell.SetBinding(TextCell.TextProperty, nameof(SelectionItem.Text));
                cell.SetBinding(TextCell.AutomationIdProperty, nameof(SelectionItem.AutomationID));
                return cell;
            });
            MenuList.ItemSelected += async (s, e) =>
            {
                if (!(e.SelectedItem is SelectionItem item))
                    return;
                MenuList.SelectedItem = null;
                IsPresented = false;
                await NavigateFromMenuAsync(int.Parse(item.LexicalKey));
            };

            Flyout = new ContentPage { Title = "Menu", Content = MenuList };
            Detail = new NavigationPage(new ContentPage());

            NavigateBasedOnCurrentState();
        }

        public void NavigateBasedOnCurrentState()
        {
            if (SPOTApp.AppLicense == null)
            {
                Detail = new NavigationPage(new LicensePage());
            }
            else if (string.IsNullOrEmpty(SPOTApp.APIT.CurrentLoginInfo?.LoginPin))
            {
                Detail = new NavigationPage(new LoginWithPINPage());
            }
            else if (SPOTApp.CurrentStore == null || SPOTApp.CurrentStoreSettings == null)
            {
                _ = SelectStoreAsync();
            }
            else
            {
                MenuList.ItemsSource = MenuItems();
                SPOTApp.SelectItem(this, $"Store {SPOTApp.CurrentStore.NodeNumber}", "Actions", MenuItems(),
                    async (s) => await NavigateFromMenuAsync(int.Parse(s)), true);
            }
        }

        public async Task NavigateFromMenuAsync(int id)
        {
            switch ((MainPageItem)id)
            {
                case MainPageItem.Rack:
                    await ScanPage.InitForRackAsync(this);
                    break;

                case MainPageItem.ProcessStep:
                    ScanPage.InitForProcessStep(this);
                    break;

                case MainPageItem.Inventory:
                    await Detail.Navigation.PushAsync(new InventoryScanPage());
                    break;

                case MainPageItem.HSLPhoto:
                    await Detail.Navigation.PushAsync(new HSLScanPage(this));
                    break;

                case MainPageItem.ChangeStore:
                    await SelectStoreAsync(true);
                    break;

                case MainPageItem.Settings:
                    await Detail.Navigation.PushAsync(new SettingsPage());
                    break;

                case MainPageItem.About:
                    await Detail.Navigation.PushAsync(new AboutPage());
                    break;

                case MainPageItem.RevokeLicense:
                    var revokeResult = await SPOTApp.APIT.RegisterDeviceLicense(SPOTApp.AppLicense.LicenseType, "V");
                    if (revokeResult.Failed)
                    {
                        if (!revokeResult.Cancelled)
                            await SPOTApp.DisplayMessageCloseNoAction("Could Not Revoke License", revokeResult.Message ?? "", true);
                        return;
                    }
                    SPOTApp.AppLicense = null;
                    SPOTApp.LicenseBackupHandler?.SaveLicense(null);
                    NavigateBasedOnCurrentState();
                    break;

                case MainPageItem.Logout:
                    // The user leaves; the device stays logged in to its account for the next user's PIN.
                    await SPOTApp.APIT.Logoff();
                    SPOTApp.APIT.CurrentLoginInfo.LoginPin = string.Empty;
                    var lastLogin = SPOTApp.DB.GetValue<LoginInfo>("LastLoginInfo");
                    if (lastLogin.Status == DBResultStatus.Success)
                    {
                        lastLogin.Result.LoginPin = string.Empty;
                        await SPOTApp.DB.SetValueAsync("LastLoginInfo", lastLogin.Result);
                    }
                    NavigateBasedOnCurrentState();
                    break;
            }
        }

        async Task SelectStoreAsync(bool change = false)
        {
            if (!change && !SPOTApp.CurrentUserSettings.Rights.System.AllowActivityInOtherStores)
            {
                // Users bound to their own store work there.
                await SwitchStoreAsync(SPOTApp.CurrentUserInfo.PrincipalSPAccountNodeID);
                return;
            }

            var storesResult = await SPOTApp.APIT.GetStoreList(CachePolicy.CacheElseGetFreshAndCache, false);
            if (storesResult.Failed || storesResult.ResultObject == null)
            {
                if (!storesResult.Cancelled)
                    await SPOTApp.DisplayMessageCloseNoAction("Could Not Load Stores", storesResult.Message ?? "", true);
                return;
            }

            var stores = storesResult.ResultObject.Select(s => new SelectionItem { LexicalKey = $"{s.InstanceID}", Text = s.NodeNumber + " - " + s.Name, AutomationID = s.NodeNumber ?? "" });
            SPOTApp.SelectItem(this, "Select Store", "Select Store", stores, async (s) => await SwitchStoreAsync(Guid.Parse(s)), !change);
        }

        async Task SwitchStoreAsync(Guid? accountNodeId)
        {
            var storesResult = await SPOTApp.APIT.GetStoreList(CachePolicy.CacheElseGetFreshAndCache, false);
            var settingsResult = accountNodeId.HasValue ? await SPOTApp.APIT.GetStoreSettings(accountNodeId.Value, CachePolicy.ForceRefresh) : null;
            var store = storesResult.ResultObject?.FirstOrDefault(s => s.InstanceID == accountNodeId);
            if (storesResult.Failed || settingsResult == null || settingsResult.Failed || store == null)
            {
                if (!storesResult.Cancelled && settingsResult?.Cancelled != true)
                    await SPOTApp.DisplayMessageCloseNoAction("Store Selection Error", "Connect Mobile could not switch to the selected store.", true);
                return;
            }

            SPOTApp.CurrentStore = store;
            SPOTApp.CurrentStoreSettings = settingsResult.ResultObject;
            SPOTApp.CurrentSPAccountNodeID = store.InstanceID;
            SPOTApp.SessionAutoRenewSPAccountNodeID = store.InstanceID;
            NavigateBasedOnCurrentState();
        }

        static List<SelectionItem> MenuItems()
        {
            var items = new List<SelectionItem>
            {
                Item(MainPageItem.Rack, "Rack Orders"),
                Item(MainPageItem.ProcessStep, "Processing Step"),
                Item(MainPageItem.Inventory, "Scan Inventory"),
                Item(MainPageItem.HSLPhoto, "HSL Photo"),
                Item(MainPageItem.ChangeStore, "Change Store"),
                Item(MainPageItem.Settings, "Settings"),
                Item(MainPageItem.About, "About"),
                Item(MainPageItem.Logout, "Logout")
            };
            if (SPOTApp.AppLicense != null && SPOTApp.AppLicense.LicenseType != "-")
                items.Insert(items.Count - 1, Item(MainPageItem.RevokeLicense, "Revoke License"));
            return items;
        }

        static SelectionItem Item(MainPageItem id, string text)
        {
            return new SelectionItem { LexicalKey = $"{(int)id}", Text = text, AutomationID = id.ToString() };
        }
    }
}
