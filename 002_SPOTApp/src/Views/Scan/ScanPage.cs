/*
 * Drives a scan screen and the navigation around it. Scan button events start, stop or toggle
 * scanning depending on the hold-to-scan setting, and manual entry is handed to its own handler.
 * Switching stores first saves the current store and settings in static fields, then opens a
 * process-step scan page. That page's back action, or a failed switch, puts the saved store back.
 * The file also opens wholesale scans and the order list, shows a timed success banner, and builds
 * the list-item template.
 */
#pragma warning disable 108 // new keyword hiding

using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SPOT.App.Core;
using SPOT.App.Models;
using SPOT.App.Views.ModalWait;
using SPOT.App.Views.OrderList;
using Xamarin.Forms;

namespace SPOT.App.Views.Scan
{
    [global::Xamarin.Forms.Xaml.XamlCompilationAttribute(global::Xamarin.Forms.Xaml.XamlCompilationOptions.Compile)]
    public partial class ScanPage : global::Xamarin.Forms.ContentPage
    {
        /// <summary>
        /// Built once, when the type is first initialized, so these values stay as the settings
        /// were at that moment even if the user changes them later.
        /// </summary>
        private static Dictionary<string, string> AdditionalEventProperties = new Dictionary<string, string>
        {
            { "SettingsContinuousScan", string.Format("{0}", SPOTApp.AppSettings.ContinuousScanMode) },
            { "SettingsHoldToScan", string.Format("{0}", SPOTApp.AppSettings.HoldToScan) }
        };

        private static readonly List<string> locationTypes = new List<string>
        {
            "Auto - Initials",
            "Auto - Phone x 4",
            "Auto - Phone x 2",
            "Auto - Last Name",
            "Auto - Last Init",
            "Auto - None"
        };

        /// <summary>
        /// Static and shared by every page instance. Each successful switch overwrites them, so
        /// only one level of restore is possible.
        /// </summary>
        private static StoreInfo PrevStore = null;
        private static StoreSettings PrevSettings = null;

        /// <summary>
        /// A tap toggles scanning only in tap mode. In hold-to-scan mode, press and release start
        /// and stop it instead, so each gesture is handled by one mode only.
        /// </summary>
        private async void ScanButton_Clicked(object s, EventArgs e)
        {
            if (!SPOTApp.AppSettings.HoldToScan)
            {
                await ToggleScanningAsync();
            }
        }

        private async void ScanButton_Pressed(object s, EventArgs e)
        {
            if (SPOTApp.AppSettings.HoldToScan)
            {
                await StartScanningAsync();
            }
        }

        private async void ScanButton_Released(object s, EventArgs e)
        {
            if (SPOTApp.AppSettings.HoldToScan)
            {
                await StopScanningAsync();
            }
        }

        private async void OnManualEntryTapped()
        {
            await ProcessManualEntryAsync();
        }

        private static async void OpenOrderList()
        {
            var masterPage = global::Xamarin.Forms.Application.Current.MainPage as MasterDetailPage;
            await masterPage.Detail.Navigation.PushAsync(new OrderListPage());
        }

        /// <summary>
        /// Dereferences PrevStore, so it must only run after SwitchStoreAndScanAsync has saved a
        /// store. It resets both node-ID fields to match the restored store.
        /// </summary>
        private static void RestorePreviousStore()
        {
            SPOTApp.CurrentStore = PrevStore;
            SPOTApp.CurrentStoreSettings = PrevSettings;
            SPOTApp.CurrentSPAccountNodeID = PrevStore.InstanceID;
            SPOTApp.SessionAutoRenewSPAccountNodeID = PrevStore.InstanceID;
        }

        /// <summary>
        /// Guid.Parse throws a FormatException if s is not a GUID. The new store is looked up by
        /// InstanceID in the already-fetched store list.
        /// </summary>
        private static async Task SwitchStoreAndScanAsync(MasterDetailPage masterPage, ProcessStep ps, APITResult<List<StoreInfo>> storesResult, string s)
        {
            Guid accountNodeId = Guid.Parse(s);
            // ForceRefresh skips any cached settings, so the switched-to store's settings are
            // fetched fresh.
            APITResult<StoreSettings> settingsResult = await SPOTApp.APIT.GetStoreSettings(accountNodeId, CachePolicy.ForceRefresh);
            if (!settingsResult.Failed)
            {
                // Saved before anything is overwritten, so a restore can undo every field set
                // below.
                PrevStore = SPOTApp.CurrentStore;
                PrevSettings = SPOTApp.CurrentStoreSettings;
                SPOTApp.CurrentStore = storesResult.ResultObject.FirstOrDefault(store => store.InstanceID == accountNodeId);
                SPOTApp.CurrentStoreSettings = settingsResult.ResultObject;
                SPOTApp.CurrentSPAccountNodeID = SPOTApp.CurrentStore?.InstanceID;
                SPOTApp.SessionAutoRenewSPAccountNodeID = SPOTApp.CurrentStore?.InstanceID;
                // No store in the list matched the ID, but the settings and node IDs have already
                // been replaced. Choosing Close in the popup restores the saved store.
                if (SPOTApp.CurrentStore == null)
                {
                    await SPOTApp.DisplayMessageAsync("Store Selection Error", "Connect Mobile could not switch to the selected store.", new PopupAction[]
                    {
                        new PopupAction("Close", RestorePreviousStore)
                    }, false);
                    return;
                }

                ScanPage scanPage = new ScanPage(masterPage, ps, ScanMode.ProcessStep, ps.LocationType, null);
                // Restores the store before popping, so the page underneath sees the original
                // store again.
                scanPage.OnBackPressed = new Command(async () =>
                {
                    RestorePreviousStore();
                    await masterPage.Detail.Navigation.PopAsync();
                });
                await masterPage.Detail.Navigation.PushAsync(scanPage);
            }
            else
            {
                // A cancelled request ends quietly, with no error popup.
                if (settingsResult.Cancelled)
                {
                    return;
                }

                await SPOTApp.DisplayMessageAsync("Store Settings Error", "Connect Mobile could not load store settings. Please check your Internet connection.", new PopupAction[]
                {
                    new PopupAction("Close", () => { })
                }, false);
            }
        }

        private static async Task OpenWholesaleScanAsync(MasterDetailPage masterPage, ProcessStep step, string s)
        {
            // Passes s where the process-step path passes ps.LocationType.
            ScanPage scan = new ScanPage(masterPage, step, ScanMode.Wholesale, s, null);
            await masterPage.Detail.Navigation.PushAsync(scan);
            // The back command is assigned after the page has been pushed, and PopAsync inside it
            // is not awaited.
            scan.OnBackPressed = new Command(() =>
            {
                masterPage.Detail.Navigation.PopAsync();
            });
        }

        /// <summary>
        /// Shows a green modal wait with the message for 1500 ms, then disposes the wrapper when
        /// the using block ends.
        /// </summary>
        private static async Task ShowSuccessMessageAsync(string message)
        {
            using (var wait = new ModalWaitWrapper())
            {
                await wait.InitAsync(message, global::Xamarin.Forms.Color.Green, true);
                await Task.Delay(1500);
            }
        }

        /// <summary>
        /// Each cell stacks a bold, non-wrapping title over a word-wrapped description. Both are
        /// bound by property name to ItemTitleAndDescription.
        /// </summary>
        private static DataTemplate CreateItemTemplate()
        {
            return new DataTemplate(() =>
            {
                var titleText = new Label
                {
                    LineBreakMode = LineBreakMode.NoWrap,
                    TextColor = global::Xamarin.Forms.Color.FromRgb(32, 32, 32),
                    FontAttributes = FontAttributes.Bold,
                    FontSize = 20
                };
                // Binds the title label's AutomationId to the item's ID, so each row can be found
                // by automation tools.
                titleText.SetBinding(Element.AutomationIdProperty, nameof(ItemTitleAndDescription.ID));
                titleText.SetBinding(Label.TextProperty, nameof(ItemTitleAndDescription.Title));

                var descriptionText = new Label
                {
                    LineBreakMode = LineBreakMode.WordWrap,
                    TextColor = global::Xamarin.Forms.Color.FromRgb(64, 64, 64),
                    FontSize = 16
                };
                descriptionText.SetBinding(Label.TextProperty, nameof(ItemTitleAndDescription.Description));

                var itemStack = new StackLayout
                {
                    Padding = new Thickness(10)
                };
                itemStack.Children.Add(titleText);
                itemStack.Children.Add(descriptionText);

                return new ViewCell
                {
                    View = itemStack
                };
            });
        }
    }
}
