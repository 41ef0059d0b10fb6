/*
 * Commits a scanned invoice and location to the server, updates the scan page's display, and
 * builds the scan page for each kind of scan. CommitInvoiceScanAsync builds a session record and
 * sends the production status update. It may warn about a repeated scan, then either opens
 * price-later pricing or confirms the scan, and resets the page for the next one. UpdateLocation,
 * PadLocation and UpdateInvoiceKey keep the labels and the RackLocation and InvoiceKey state in
 * step. The static Init methods let the user pick a step, route, store or wholesaler before
 * pushing a ScanPage onto the flyout detail navigation stack.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

using SPOT.App.Core;
using static SPOT.App.Core.APITChannel;
using SPOT.App.Models;
using SPOT.App.Views.PriceLater;
using ZXingScannerView = ZXing.Net.Mobile.Forms.ZXingScannerView;
using System.Diagnostics;

namespace SPOT.App.Views.Scan
{
    public partial class ScanPage
    {

        #region Scan Commit

        /// <summary>
        /// Returns true when the scan was recorded or the server call was cancelled, and false
        /// after a failure has been shown. On success the record joins SPOTApp.CurrentSession, and
        /// the page is reset for the next scan.
        /// </summary>
        private async Task<bool> CommitInvoiceScanAsync()
        {
            // The record takes RackLocation here, before the Auto - None branch below can replace
            // it. The session entry therefore keeps the value shown on the page, while the server
            // receives the preset location's name.
            ScannedInvoice scannedInvoice = new ScannedInvoice
            {
                InvoiceKey = InvoiceKey,
                RackLocation = RackLocation,
                Initials = SPOTApp.CurrentUserInfo.Initials
            };

            // Only these modes set ProcessingStep, and any other mode leaves it unset. The warning
            // text below depends on this value being exactly "Rack".
            switch(ScanMode)
            {
                case ScanMode.RackManual:
                case ScanMode.RackAutoPreset:
                case ScanMode.RackAutoScan:
                    scannedInvoice.ProcessingStep = "Rack";
                    break;

                // In process-step mode the page's location value holds the step identifier, so it
                // is used as the processing step itself.
                case ScanMode.ProcessStep:
                    scannedInvoice.ProcessingStep = RackLocation;
                    break;

                // Wholesale scans keep a fixed step name and carry the chosen wholesaler, held in
                // RackLocation, as the specifier.
                case ScanMode.Wholesale:
                    scannedInvoice.ProcessingStep = "Wholesale";
                    scannedInvoice.ProcessingStepSpecifier = RackLocation;
                    break;
            }
            scannedInvoice.SPUserID = SPOTApp.CurrentUserInfo.UserID;
            scannedInvoice.IsSynced = false;

            // locationType stays empty unless a preset location with a type is active, so manual
            // scans send an empty location type to the server.
            string locationType = string.Empty;
            if ((CurrentAutoRackLocation != null) && !(string.IsNullOrEmpty(CurrentAutoRackLocation.LocationType)))
            {
                locationType = CurrentAutoRackLocation.LocationType;
                if (CurrentAutoRackLocation.LocationType == "Auto - None")
                {               // For the Auto-None case, the location is entered in the Scan screen.
                    RackLocation = CurrentAutoRackLocation.Name;
                }
            }

            // Server call that records the step for this invoice. Everything after it depends on
            // whether the call succeeded.
            APITResult<UpdateProductionStatusResult> result = await SPOTApp.APIT.UpdateProductionStatus(ScanProcessStep.Name, InvoiceKey, RackLocation, locationType, SPOTApp.CurrentUserInfo.UserID, ExtraId, AdditionalEventProperties);

            if (result.Failed)
            {
                // A cancelled call counts as handled: nothing is cleared and no error is shown.
                if (result.Cancelled)
                {
                    return true;
                }

                SPOTApp.PlaySound(Sounds.Error);
                // After a failure the invoice key is cleared so the next barcode starts a new
                // scan. In manual rack mode the typed location is also cleared, because it must be
                // entered again.
                UpdateInvoiceKey(string.Empty);
                if (ScanMode == ScanMode.RackManual)
                {
                    UpdateLocation(string.Empty, false);
                }

                await ShowErrorMessageAsync(result.Message);
                return false;
            }

            // Check for Order Already Scanned and Rack Only 

            if (SPOTApp.CurrentStoreSettings.WarnIfAlreadyRacked)
            {
                // Acts as a gate so the method does not go on until the warning popup has been
                // closed. Each path that shows no popup sets false at once, so the await below
                // never blocks on those paths.
                TaskCompletionSource<bool> warning = new TaskCompletionSource<bool>();

                // History lookup failures are not reported, and the commit simply goes on without
                // the warning.
                var response = await SPOTApp.APIT.LookupInvoiceHistoryAsync(InvoiceKey);

                if (!response.Failed)
                {
                    if (response != null && response.ResultObject?.Items?.Count > 0)
                    {
                        var list = response.ResultObject.Items; // for debugger
                        // Takes the newest history entry for the step being scanned. A warning
                        // also needs at least two valid-step entries. For example, two entries
                        // with status 129 and one entry named like the current step gives a
                        // warning, but a single status-129 entry gives none.
                        var alreadyAtScannedStep = list.FindLast(dx => dx.ProductionStatusName == ScanProcessStep.Name);
                        // Internal status 129 indicates a valid step performed.
                        if (alreadyAtScannedStep != null && list.Count(y => y.InternalStatusID == 129 ) > 1)   // There are multiple entries for valid steps performed.
                        {
                            // Rack modes get a message that includes the location; other steps get
                            // one without it. Both only inform, since the scan is already
                            // recorded.
                            if (scannedInvoice.ProcessingStep == "Rack")
                            {
                                // The Close action completes the gate task, which releases the
                                // await further down.
                                await SPOTApp.DisplayMessageAsync("WARNING - ALREADY RACKED",
                                    $"The order scanned was already racked. " +
                                    $"{alreadyAtScannedStep.EntryDateTime.ToShortDateString()} {alreadyAtScannedStep.EntryDateTime.ToShortTimeString()}{Environment.NewLine}" +
                                    $"   Workstation: {alreadyAtScannedStep.WorkstationName }{Environment.NewLine}" +
                                    $"   User: {alreadyAtScannedStep.UserInitials}{Environment.NewLine}" +
                                    $"   Location: {alreadyAtScannedStep.RackLocation}{Environment.NewLine}" +
                                    "(This step will be processed anyway)",
                                    new PopupAction("Close", () => warning.SetResult(true)));
                            }
                            else
                            {
                                await SPOTApp.DisplayMessageAsync("WARNING - ALREADY SCANNED",
                                    $"The order scanned was already scanned to this step. " +
                                    $"{alreadyAtScannedStep.EntryDateTime.ToShortDateString()} {alreadyAtScannedStep.EntryDateTime.ToShortTimeString()}{Environment.NewLine}" +
                                    $"   Workstation: {alreadyAtScannedStep.WorkstationName }{Environment.NewLine}" +
                                    $"   User: {alreadyAtScannedStep.UserInitials}{Environment.NewLine}" +
                                    Environment.NewLine + "(This step will be processed anyway)",
                                    new PopupAction("Close", () => warning.SetResult(true)));

                            }
                        }
                        else
                        {
                            warning.SetResult(false);
                        }
                    }
                    else
                    {
                        warning.SetResult(false);
                    }
                }
                else
                {
                    warning.SetResult(false);
                } 

                await warning.Task;

            }

            // Price-later items on the result send the user to pricing instead of the OK popup.
            // The invoice is added to the session in both branches.
            if (result.ResultObject.PriceLaterItems?.Count > 0)
            {
                SPOTApp.PlaySound(Sounds.PriceLater);
                SPOTApp.CurrentSession.Add(scannedInvoice);
                UpdateOrderListInfo();
                // Scanning stops before the pricing page is pushed onto the flyout detail stack.
                await StopScanningAsync();
                PriceLaterPage pricing = new PriceLaterPage(MasterPage, result.ResultObject.PriceLaterItems, InvoiceKey);
                await ((FlyoutPage)MasterPage).Detail.Navigation.PushAsync(pricing);
            }
            else
            {
                SPOTApp.PlaySound(Sounds.OK);
                SPOTApp.CurrentSession.Add(scannedInvoice);
                UpdateOrderListInfo();
                await ShowOKMessage("Scan Accepted");
            }

            // The key is cleared, and in manual rack mode the location too, so the next scan
            // starts empty.
            UpdateInvoiceKey(string.Empty);
            if ( ScanMode == ScanMode.RackManual )
            {
                UpdateLocation(string.Empty, false);
            }

            // In continuous mode scanning restarts at once. Otherwise the scan button returns to
            // its idle "+" look, sized by the large-button setting.
            if (SPOTApp.AppSettings.ContinuousScanMode)
            {
                await StartScanningAsync();
            }
            else
            {
                ScanButton.Text = "+";
                ScanButton.Padding = new Thickness(0,0,0,0);

                if (SPOTApp.AppSettings.LargeScanButtonEnabled)
                {
                    ScanButton.FontSize = 21;
                }
                else
                {
                    ScanButton.FontSize = 14;
                }
            }

            return true;

        }

        /// <summary>
        /// Refreshes the recent-scan summary from the session. The last entry fills
        /// LastInvoiceLabel and the one before it fills PrevLastInvoiceLabel. For example, with 3
        /// entries both labels are filled and InvoiceList and FrameMoreScanned are shown, but
        /// FrameEvenMoreScanned stays hidden until there are 4.
        /// </summary>
        private void UpdateOrderListInfo()
        {
            InvoiceList.IsVisible = (SPOTApp.CurrentSession.Count > 2);

            if (SPOTApp.CurrentSession.Count > 0)
            {
                ScannedInvoice lastInv = SPOTApp.CurrentSession.Last();
                LastInvoiceLabel.Text = lastInv.InvoiceKey + " - " + lastInv.RackLocation;
            }
            else
            {
                LastInvoiceLabel.Text = "none";
            }

            if (SPOTApp.CurrentSession.Count > 1)
            {
                // ElementAt(Count - 2) is the second-to-last scan, and this branch runs only when
                // at least two entries exist.
                ScannedInvoice prevInv = SPOTApp.CurrentSession.ElementAt(SPOTApp.CurrentSession.Count - 2);
                PrevLastInvoiceLabel.Text = prevInv.InvoiceKey + " - " + prevInv.RackLocation;
            }
            else
            {
                PrevLastInvoiceLabel.Text = "";
            }

            InvoicesStack.IsVisible = (SPOTApp.CurrentSession.Count > 0);
            FrameMoreScanned.IsVisible = (SPOTApp.CurrentSession.Count > 2);
            FrameEvenMoreScanned.IsVisible = (SPOTApp.CurrentSession.Count > 3);

        }

        #endregion

        #region Operational & UI Support Methods

        /// <summary>
        /// Keeps the InvoiceKey state and its label the same; callers pass an empty string to
        /// reset.
        /// </summary>
        public void UpdateInvoiceKey(string invoiceKey)
        {
            InvoiceKey = invoiceKey;
            InvoiceKeyLabel.Text = invoiceKey;
        }

        /// <summary>
        /// Returns an empty string when nothing was shown or the call was cancelled, the server
        /// message on failure, and "DISPLAYED" after the popup opens. The continuation runs only
        /// from that popup's OK action, so callers must go on by themselves for every other result.
        /// </summary>
        public async Task<string> CheckForOtherLocations(string invoiceKey, Action continuation = null)
        {

            if (string.IsNullOrEmpty(invoiceKey)) { return string.Empty; }


            // The lookup only runs for manual racking on the "Rack" step when the store enables
            // showing other rack locations.
            if (ScanMode == ScanMode.RackManual && ScanProcessStep.Name == "Rack" && SPOTApp.CurrentStoreSettings.ShowOtherRackLocations)
            {
                APITResult<List<InvoiceLocationInfo>> otherInfoResult = await SPOTApp.APIT.GetOtherInvoices(invoiceKey, SPOTApp.CurrentStore.InstanceID, ScanProcessStep.InstanceID);
                if (otherInfoResult.Failed)
                {
                    if (otherInfoResult.Cancelled) { return string.Empty; }
                    return otherInfoResult.Message;
                }

                // Each other invoice is listed as "key / location" on its own line.
                if (otherInfoResult != null && otherInfoResult.ResultObject?.Count > 0)
                {
                    //time for display
                    string displayText = string.Join("\r\n", otherInfoResult.ResultObject.Select(l => l.InvoiceKey + " / " + l.RackLocation));
                    SPOTApp.PlaySound(Sounds.NeedHelp);
                    await SPOTApp.DisplayMessageAsync("Other Invoices", "Other Invoices For This Customer\r\n\r\n" + displayText, new PopupAction("OK", continuation));

                    return "DISPLAYED";
                } 
            }

            return string.Empty;
        }

        /// <summary>
        /// Sets the label and the RackLocation state, and returns the value it stored. Padding is
        /// applied only when asked for and store settings are loaded.
        /// </summary>
        public string UpdateLocation(string location, bool pad)
        {
            string result;
            if (pad && SPOTApp.CurrentStoreSettings != null)
            {
                // The only case that skips padding is auto-preset mode with a location whose type
                // is in locationTypes; those names are kept exactly as given.
                if ( (ScanMode != ScanMode.RackAutoPreset) || (CurrentAutoRackLocation == null) || (string.IsNullOrEmpty(CurrentAutoRackLocation.LocationType)) || (!locationTypes.Contains(CurrentAutoRackLocation.LocationType)) )
                {
                    result = PadLocation(location, SPOTApp.CurrentStoreSettings.RackLocationPadToDigits);
                }
                else
                {
                    result = location;
                }
            }
            else
            {
                result = location;
            }

            RackLocationLabel.Text = result;
            RackLocation = result;
            return result;
        }

        /// <summary>
        /// Splits the location into a non-digit prefix and the rest. When the rest is all digits,
        /// it is left-padded with zeros and everything is uppercased. For example, "a12" with 4
        /// digits becomes "A0012", "A1B" becomes "A1B", and "abc" becomes "ABC". PadLeft never
        /// shortens, so longer numbers stay as they are.
        /// </summary>
        private string PadLocation(string location, int padToDigits)
        {
            if (!string.IsNullOrEmpty(location))
            {
                int i = 0;
                int len = location.Length;
                string alpha = string.Empty;

                // Stops at the first digit and builds the prefix from the characters before it.
                for (; i < len; i++)
                {
                    string ch = location.Substring(i, 1);
                    if (IsNumeric(ch))
                    {
                        break;
                    }
                    alpha += ch;
                }

                // i equals len when no digit was found, and then only uppercasing applies.
                if (i < len)
                {
                    string loc = location.Substring(i);
                    if (IsNumeric(loc))
                    {
                        return (alpha + loc.PadLeft(padToDigits, '0')).ToUpper();
                    }
                }
                return location.ToUpper();
            }
            return string.Empty;
        }

        /// <summary>
        /// Checks if the entire value is a string representation of a number.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private bool IsNumeric(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return false;
            }

            // char.IsDigit accepts any Unicode decimal digit, not just ASCII 0-9.
            return value.All(char.IsDigit);
        }

        /// <summary>
        /// Closes the mode menu and maps the chosen title to a scan mode. An unknown title changes
        /// only the header. Clearing the selection lets the same item be picked again, and
        /// PrepareScanMode then resets the page for the new mode.
        /// </summary>
        private async void OnItemSelected(object sender, SelectedItemChangedEventArgs args)
        {
            expander.IsExpanded = false;
            if (!(args.SelectedItem is ItemTitleAndDescription selectedItem))
            {
                return;
            }

            HeaderLabel.Text = selectedItem.Title;

            switch (selectedItem.Title)
            {
                case "Manual Scan":
                    ScanMode = ScanMode.RackManual;
                    break;

                case "Auto Scan":
                    ScanMode = ScanMode.RackAutoScan;
                    break;

                case "Auto Preset":
                    ScanMode = ScanMode.RackAutoPreset;
                    break;
            }
            ItemsListView.SelectedItem = null;
            await PrepareScanMode();
            await Task.CompletedTask;
        }

        /// <summary>
        /// Sets up the camera scanner for the configured provider. Scandit is injected only when
        /// its handler exists, ZXing gets its own view, and the other providers need no setup here.
        /// </summary>
        private void InitializeScanner()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {
                case BarcodeScanningProvider.None:
                    break;

                case BarcodeScanningProvider.Scandit:
                    if (SPOTApp.ScanditHandler != null)
                    {
                        SPOTApp.ScanditHandler.InjectIntoPage(BarcodeArea, SymbologySet.Typical1DAnd2D);
                    }
                    break;

                case BarcodeScanningProvider.Native:
                    break;

                case BarcodeScanningProvider.ZXing:
                    InjectZXing();
                    break;
            }
        }

        private void InjectZXing()
        {
            // Limits decoding to all 1D formats plus QR codes.
            ZXing.Mobile.MobileBarcodeScanningOptions options = ZXing.Mobile.MobileBarcodeScanningOptions.Default;
            options.PossibleFormats = new List<ZXing.BarcodeFormat>()
                {
                    ZXing.BarcodeFormat.All_1D,
                    ZXing.BarcodeFormat.QR_CODE
                };
            options.DelayBetweenContinuousScans = 1000;   // Attempt to prevent duplicate scan events in success popup screen

            // The view starts idle; scanning is switched on elsewhere.
            ZXScan = new ZXingScannerView
            {
                IsScanning = false,
                Options = options
            };

            ZXScan.OnScanResult +=
                (result) =>
                {
                    // HandleScanAsync updates the UI, so the handler switches to the main thread
                    // after vibrating for feedback.
                    Device.BeginInvokeOnMainThread(async () =>
                    {
                        DeviceServices.Current.Vibrate();
                        await HandleScanAsync(result.Text);
                    });
                };

            // Inserting at index 1 puts the scanner after the first child of BarcodeArea, so that
            // child must already be there.
            BarcodeArea.Children.Insert(1, ZXScan);
        }

        #endregion

        #region Internal Methods

        /// <summary>
        /// Clears the invoice key, the location and the preset location before any mode change, so
        /// values from the previous mode cannot leak into the next scan. Only auto-preset mode then
        /// asks for a location.
        /// </summary>
        private async Task PrepareScanMode()
        {
            UpdateInvoiceKey(string.Empty);
            UpdateLocation(string.Empty, false);
            CurrentAutoRackLocation = null;

            if (ScanMode == ScanMode.RackAutoPreset)
            {
                await SelectPresetLocation();
            }
        }

        /// <summary>
        /// Offers every store rack location whose type is not "Manual", plus a CANCEL entry. With
        /// none to offer, closing the notice falls back to manual mode.
        /// </summary>
        private async Task SelectPresetLocation()
        {

            MasterDetailPage masterPage = Application.Current.MainPage as MasterDetailPage;
            List<SelectionItem> items = new List<SelectionItem>();

            foreach (RackLocation location in SPOTApp.CurrentStoreSettings.RackLocations)
            {
                if (location.LocationType != "Manual")
                {
                    items.Add(new SelectionItem { LexicalKey = location.Name, Text = location.Name, AutomationID = location.Name.Replace(" ", string.Empty) });
                }
            }

            if (items.Count == 0)
            {
                await SPOTApp.DisplayMessageAsync
                (
                    title: "Locations Not Defined",
                    message: "No auto rack locations have been defined for this store. Please check your store settings.",
                    new PopupAction("Close", () =>
                    {
                        ScanMode = ScanMode.RackManual;
                        HeaderLabel.Text = "Manual Scan";
                    })
                );
            }
            else
            {
                items.Add(new SelectionItem { LexicalKey = "CANCEL", Text = "CANCEL" });

                // The chosen name is looked up again in the store settings to get the full
                // location. The location is set unpadded, and the picker page is popped after
                // either choice.
                SPOTApp.SelectItem(masterPage, "Select Preset Location", "Select Preset Location", items, async (s) =>
                {
                    if (s != "CANCEL")
                    {
                        CurrentAutoRackLocation = SPOTApp.CurrentStoreSettings.RackLocations.FirstOrDefault(r => r.Name == s);
                        UpdateLocation(s, false);
                    }
                    else
                    {
                        ScanMode = ScanMode.RackManual;
                        CurrentAutoRackLocation = null;
                        HeaderLabel.Text = "Manual Scan";
                    }
                    await masterPage.Detail.Navigation.PopAsync();
                },
                false,
                  () => {
                      ScanMode = ScanMode.RackManual;
                      CurrentAutoRackLocation = null;
                      HeaderLabel.Text = "Manual Scan";
                      return false;
                  },  // Process Cancel (Close button pressed)     
                  () =>
                  {
                      // This last callback reverts to manual mode only when no preset location
                      // ended up chosen, so a completed selection is kept.
                      if (CurrentAutoRackLocation == null)
                      {
                          ScanMode = ScanMode.RackManual;
                          HeaderLabel.Text = "Manual Scan";
                      }
                  });
            }
        }

        /// <summary>
        /// Continue restarts scanning only in continuous mode without hold-to-scan. In other modes
        /// the user starts the next scan by hand.
        /// </summary>
        private async Task ShowErrorMessageAsync(string message)
        {
            SPOTApp.PlaySound(Sounds.Error);
            await SPOTApp.DisplayMessageAsync(
                title: "Scan Error",
                message: message,
                new PopupAction("Continue", async () =>
                {
                    if (!SPOTApp.AppSettings.HoldToScan && SPOTApp.AppSettings.ContinuousScanMode)
                    {
                        await StartScanningAsync();
                    }
                }), true);
        }

        /// <summary>
        /// Builds a three-row popup: a 45-unit title row, a message row taking the rest, and a
        /// 45-unit OK row. The OK button's handler, not this method, pops navigation, dismisses the
        /// popup and restarts scanning in continuous mode.
        /// </summary>
        async Task ShowOKMessage(string message)
        {
            PopupContent modalContent = new PopupContent() { IsFullScreen = false };

            Grid GridContent = new Grid();
            GridContent.RowDefinitions.Add(new RowDefinition { Height = 45 });
            GridContent.RowDefinitions.Add(new RowDefinition { Height = GridLength.Star });
            GridContent.RowDefinitions.Add(new RowDefinition { Height = 45 });

            Label LabelTitle = new Label();
            LabelTitle.Text = "Scan Result";
            LabelTitle.HeightRequest = 45;
            LabelTitle.HorizontalOptions = LayoutOptions.CenterAndExpand;
            LabelTitle.HorizontalTextAlignment = TextAlignment.Center;
            LabelTitle.FontSize = 18;
            LabelTitle.TextColor = Color.White;
            LabelTitle.Margin = new Thickness(10, 10, 10, 10);
            LabelTitle.VerticalOptions = LayoutOptions.Center;
            GridContent.Children.Add(LabelTitle, 0, 0);

            Button ButtonCancel = new Button();
            ButtonCancel.BorderColor = Color.FromHex("#32CD32");
            ButtonCancel.BackgroundColor = Color.FromHex("#228B22");
            ButtonCancel.Text = "OK";
            ButtonCancel.Clicked += async (s, e) =>
            {
                await Navigation.PopAsync();
                await modalContent.DismissAsync();
                // Scanning is stopped before a possible restart, so continuous mode always begins
                // again from a stopped scanner.
                await StopScanningAsync();

                if (SPOTApp.AppSettings.ContinuousScanMode)
                {
                    await StartScanningAsync();
                }
            };
            GridContent.Children.Add(ButtonCancel, 0, 2);

            StackLayout StackView = new StackLayout();
            StackView.Padding = new Thickness(10, 10, 10, 10);
            StackView.VerticalOptions = LayoutOptions.FillAndExpand;
            StackView.Children.Add(new Label { Text = message, HorizontalOptions = LayoutOptions.CenterAndExpand, VerticalOptions = LayoutOptions.Center });
            GridContent.Children.Add(StackView, 0, 1);

            modalContent.PresentAsync(Application.Current.MainPage as MasterDetailPage, GridContent);
        }

        #endregion

        #region Scan Page Initializers

        /// <summary>
        /// Opens a manual rack scan using the store's step named "Rack", with a back command that
        /// pops the detail stack.
        /// </summary>
        public static async Task InitForRackAsync(MasterDetailPage masterPage)
        {
            ProcessStep rackStep = SPOTApp.CurrentStoreSettings.ProcessSteps.FirstOrDefault(p => p.Name == "Rack");
            ScanPage scanPage = new ScanPage(masterPage, rackStep, ScanMode.RackManual, "", null)
            {
                OnBackPressed = new Command(() =>
                {
                    masterPage.Detail.Navigation.PopAsync();
                })
            };
            await masterPage.Detail.Navigation.PushAsync(scanPage);
        }

        /// <summary>
        /// Loads the route list for the current account node, with the cache first. It returns
        /// quietly on failure and pushes a process-step scan page for the route the user picks.
        /// </summary>
        public static async void InitForRoute(ProcessStep ps, MasterDetailPage masterPage)
        {
            APITResult<List<StoreRouteInfo>> storesResult = await SPOTApp.APIT.GetRouteList(SPOTApp.CurrentSPAccountNodeID.Value, CachePolicy.CacheElseGetFreshAndCache, false);
            if (storesResult.Failed || storesResult.ResultObject == null) { return; }

            // The key is the route's InstanceID as text, and Guid.Parse turns it back into the
            // route id. The InstanceID must therefore format as a GUID.
            IEnumerable<SelectionItem> lexicalSource = storesResult.ResultObject.Select(s => new SelectionItem { LexicalKey = string.Format("{0}", s.InstanceID), Text = s.RouteName ?? "" });
            SPOTApp.SelectItem(masterPage, "Select New Action", "New Action", lexicalSource, async (s) =>
            {
                var routeInstanceID = Guid.Parse(s);
                ScanPage scanPage = new ScanPage(masterPage, ps, ScanMode.ProcessStep, ps.LocationType, routeInstanceID)
                {
                    OnBackPressed = new Command(() =>
                    {
                        masterPage.Detail.Navigation.PopAsync();
                    })
                };
                await masterPage.Detail.Navigation.PushAsync(scanPage);
            });
        }

        /// <summary>
        /// Lists stores as "number - name", and hands the chosen store key to
        /// SwitchStoreAndScanAsync together with the loaded result.
        /// </summary>
        public static async void InitForSpecifiedStore(ProcessStep ps, MasterDetailPage masterPage)
        {
            var storesResult = await SPOTApp.APIT.GetStoreList(CachePolicy.CacheElseGetFreshAndCache, false);
            if (storesResult.Failed || storesResult.ResultObject == null) { return; }

            IEnumerable<SelectionItem> lexicalSource = storesResult.ResultObject.Select(s => new SelectionItem { LexicalKey = string.Format("{0}", s.InstanceID), Text = s.NodeNumber + " - " + s.Name, AutomationID = s.NodeNumber ?? "" });
            SPOTApp.SelectItem(masterPage, "Select Store", "Select Store", lexicalSource, async (s) =>
            {
                await SwitchStoreAndScanAsync(masterPage, ps, storesResult, s);
            });
        }

        /// <summary>
        /// Offers every process step except "Rack" and steps of type "Customer". The chosen step's
        /// location type then picks the next screen: wholesaler choice, store choice, route choice,
        /// or a scan page straight away.
        /// </summary>
        public static void InitForProcessStep(MasterDetailPage masterPage)
        {
            List<SelectionItem> selectSteps = new List<SelectionItem>();

            foreach (ProcessStep processStep in SPOTApp.CurrentStoreSettings.ProcessSteps)
            {
                if (processStep.Name != "Rack" && processStep.LocationType != "Customer")
                {
                    string name = processStep.Name;
                    selectSteps.Add(new SelectionItem { LexicalKey = processStep.Name, Text = processStep.Name, AutomationID = name.Replace(" ", string.Empty) });
                }
            }

            SPOTApp.SelectItem(masterPage, "Select Processing Step", "Processing Steps", selectSteps, async (s) =>
            {
                ProcessStep stepToUse = SPOTApp.CurrentStoreSettings.ProcessSteps.FirstOrDefault(p => p.Name == s);
                ScanPage scanPage;

                // Nothing was selected because the presented screen was dismissed somehow.
                if (stepToUse == null)
                {
                    await SPOTApp.DisplayMessageAsync("Process Step Error", "Connect Mobile could not switch to the selected process step.",
                        new PopupAction("Close", () => Application.Current.MainPage = new Views.LoginPage.LoginPage(false)));
                }
                else if (stepToUse.LocationType == "Wholesaler")
                {
                    InitForWholesaler(stepToUse, masterPage);
                }
                else if (stepToUse.LocationType == "Account Node (Specify)")
                {
                    InitForSpecifiedStore(stepToUse, masterPage);
                }
                else if (stepToUse.LocationType == "Route")
                {
                    InitForRoute(stepToUse, masterPage);
                }
                else
                {
                    // For plain steps the step name itself is passed to the page.
                    scanPage = new ScanPage(masterPage, stepToUse, ScanMode.ProcessStep, s, null)
                    {
                        OnBackPressed = new Command(() =>
                        {
                            masterPage.Detail.Navigation.PopAsync();
                        })
                    };
                    await masterPage.Detail.Navigation.PushAsync(scanPage);
                }
            });
        }

        /// <summary>
        /// Each configured wholesaler name is both key and text. The chosen name is given to a
        /// Wholesale scan page, where it becomes the specifier.
        /// </summary>
        public static void InitForWholesaler(ProcessStep step, MasterDetailPage masterPage)
        {
            var wholesalers = SPOTApp.CurrentStoreSettings.Wholesalers.Select(w => new SelectionItem { LexicalKey = w, Text = w });
            SPOTApp.SelectItem(masterPage, "Select Wholesaler", "Wholesalers", wholesalers, async (s) =>
            {
                var scanPage = new ScanPage(masterPage, step, ScanMode.Wholesale, s, null)
                {
                    OnBackPressed = new Command(() =>
                    {
                        masterPage.Detail.Navigation.PopAsync();
                    })
                };
                await masterPage.Detail.Navigation.PushAsync(scanPage);
            });
        }

        /// <summary>
        /// Releases the screen wake lock, turns the flyout swipe gesture back on and stops scanning
        /// whenever the page is hidden.
        /// </summary>
        protected override async void OnDisappearing()
        {
            base.OnDisappearing();
            DeviceServices.Current.KeepScreenOn = false;
            ((FlyoutPage)MasterPage).IsGestureEnabled = true;
            await StopScanningAsync();
        }

        protected override async void OnAppearing()
        {
            base.OnAppearing();
            DeviceServices.Current.KeepScreenOn = true;
            // Returning from price-later pricing with ManualSubmitFlag set commits the pending
            // scan once. The flag is cleared first so later appearances do not commit again, and
            // the commit only runs when both a key and a location are present.
            if (ManualSubmitFlag)
            {
                ManualSubmitFlag = false;
                if (!string.IsNullOrEmpty(InvoiceKey) && !string.IsNullOrEmpty(RackLocation))
                {
                    await CommitInvoiceScanAsync();
                }
            }
            else if (ZXScan != null)
            {
                // Turns ZXing scanning on for 10 ms and then off again, leaving the view idle
                // until scanning is started on purpose.
                ZXScan.IsScanning = true;
                await Task.Delay(10);
                ZXScan.IsScanning = false;
            }
        }
        #endregion

    }
}
