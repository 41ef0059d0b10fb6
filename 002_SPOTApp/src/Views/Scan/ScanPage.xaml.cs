/*
 * Runs a barcode-scanning screen that pairs an invoice with a rack location and then hands the
 * pair to a commit step. The constructor sets layout, scanner, title and button handlers from the
 * starting mode and app settings. With hold-to-scan the scan button starts on press and stops on
 * release; otherwise each click toggles it. Each decoded barcode goes through HandleScanAsync,
 * which branches on the shared InvoiceKey and RackLocation state: an invoice pattern fills the
 * invoice, any other text that is not a bag tag is taken as a location, and the commit runs when
 * an invoice arrives with a location already set or a location arrives after an invoice. Before an
 * invoice is accepted, ShouldSkipLogic checks it against the current store according to the step's
 * location type.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using ZXing;
using ZXing.Net.Mobile.Forms;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using static Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page;
using Rg.Plugins.Popup.Services;
using SPOT.App.Core;
using SPOT.App.Controls;
using SPOT.App.Views.OrderList;
using System.Linq;

namespace SPOT.App.Views.Scan
{
    public partial class ScanPage : ContentPage
    {
        /// <summary>
        /// View model used as the binding context; it holds the back command and the
        /// header-expanded state, and it is only assigned at the end of the constructor.
        /// </summary>
        readonly ScanPageViewModel vm;

        /// <summary>
        /// Decides the page title, whether a location must be scanned before an invoice, and
        /// whether manual entry is given the current location.
        /// </summary>
        public ScanMode ScanMode;

        /// <summary>
        /// ZXing view; it is only switched on and off here when the scanning provider is ZXing.
        /// </summary>
        ZXingScannerView ZXScan;
        /// <summary>
        /// An empty string means no invoice has been scanned yet, and HandleScanAsync reads the
        /// next barcode as an invoice or a location depending on that.
        /// </summary>
        string InvoiceKey;
        string RackLocation;

        /// <summary>
        /// IsScanning records whether a scanner was actually started and is what the toggle checks;
        /// IsWorking drops further toggle taps while a start or stop is still awaiting.
        /// </summary>
        bool IsScanning;
        bool IsWorking;

        /// <summary>
        /// LocationType selects the store-ownership check in ShouldSkipLogic, InstanceID is sent
        /// with invoice lookups, and Name appears in the ProcessStep title.
        /// </summary>
        readonly ProcessStep ScanProcessStep;
        readonly MasterDetailPage MasterPage;
        Guid? ExtraId;

        /// <summary>
        /// HandleScanAsync treats First() as the site-prefixed form and Last() as the plain invoice
        /// form, so those two must stay at the ends of the list. Any() over the whole list decides
        /// what cannot be a location.
        /// </summary>
        readonly List<Regex> InvoicePatterns;
        /// <summary>
        /// A caret followed by digits; such a scan is neither an invoice nor an acceptable
        /// location, so it always ends in an error prompt.
        /// </summary>
        readonly List<Regex> BagTagPatterns;

        RackLocation CurrentAutoRackLocation; // Some modes will have an auto-assigned current rack location. Use this to track that.
        public bool ManualSubmitFlag; // Set this to force manual entry submit even if we have not scanned a location or invoice yet.

        /// <summary>
        /// Forwards to the view model's command, which OnBackButtonPressed executes, so it only
        /// works once vm has been assigned.
        /// </summary>
        public Command OnBackPressed
        {
            get { return this.vm.BackCommand; }
            set { this.vm.BackCommand = value; }
        }

        /// <summary>
        /// Defaults start in RackManual with no location. Both keys are set to empty before
        /// InitializeComponent, so the later checks see empty strings rather than null.
        /// </summary>
        public ScanPage(MasterDetailPage masterPage, ProcessStep step, ScanMode initialScanMode = ScanMode.RackManual, string initialRackLocation = "", Guid? extraId = null)
        {
            this.InvoiceKey = string.Empty;
            this.RackLocation = string.Empty;
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            NavigationPage.SetHasNavigationBar(this, false);

            this.MasterPage = masterPage;
            this.ScanProcessStep = step;
            this.ExtraId = extraId;

            ScanMode = initialScanMode;

            // Small screens get a shorter barcode area of 170 units.
            if (SPOTApp.IsSmallFormFactor)
                BarcodeArea.HeightRequest = 170;

            // The large button is a 60 by 60 circle, since the corner radius is half its size;
            // Start and Stop later read this same setting to pick matching glyph sizes.
            if (SPOTApp.AppSettings.LargeScanButtonEnabled)
            {
                ScanButton.FontSize = 21;
                ScanButton.BorderWidth = 0;
                ScanButton.CornerRadius = 30;
                ScanButton.HeightRequest = 60;
                ScanButton.WidthRequest = 60;
            }

            // Hold-to-scan turns off the shared master page's swipe gesture, and the else branch
            // turns it back on, since the same master page instance is kept.
            if (SPOTApp.AppSettings.HoldToScan)
            {
                this.MasterPage.IsGestureEnabled = false;
            }
            else
            {
                this.MasterPage.IsGestureEnabled = true;
            }

            InitializeScanner();

            // Seeds the location from the caller, which is empty by default, and clears the
            // invoice, so the first scan is read as either an invoice or a location.
            UpdateLocation(initialRackLocation, false);
            UpdateInvoiceKey(string.Empty);

            // The first pattern is anchored only at the start, so ".ABCD22-123456" matches;
            // HandleScanAsync then splits it into mnemonic "ABCD" and invoice "22-123456". The
            // second pattern is fully anchored and needs exactly "NN-NNNNNN".
            InvoicePatterns = new List<Regex>
            {
                new Regex(@"^[\.][A-Z]{4}"), // Used to specify when we know the site. Ex: ".OLJO"
                new Regex(@"^[0-9]{2}[\-][0-9]{6}$") // 2 digit year, 6 digti invoice number ex: "22-123456"
            };

            BagTagPatterns = new List<Regex> { new Regex(@"^[\^][0-9]+$") };

            // These two modes hide the mode expander because their mode is fixed by the caller.
            if ((initialScanMode == ScanMode.ProcessStep || initialScanMode == ScanMode.Wholesale))
            {
                expander.IsVisible = false;
            }
            // Assumes MainPage is a MasterDetailPage with a NavigationPage as its Detail; navPage
            // is only used in the default branch.
            NavigationPage navPage = ((MasterDetailPage)Xamarin.Forms.Application.Current.MainPage).Detail as NavigationPage;
            switch (ScanMode)
            {
                case ScanMode.ProcessStep:
                    Title = $"{step.Name} ({SPOTApp.CurrentUserInfo.Initials} at Store {SPOTApp.CurrentStore.NodeNumber})";
                    titleLabel.Text = Title;
                    break;

                case ScanMode.Wholesale:
                    // The wholesale title shows the initial location, so it does not change when
                    // later scans update the location.
                    Title = $"WS [{initialRackLocation}] ({SPOTApp.CurrentUserInfo.Initials} at Store {SPOTApp.CurrentStore.NodeNumber})";
                    titleLabel.Text = Title;
                    break;

                case ScanMode.RackManual:
                    Title = $"Rack ({SPOTApp.CurrentUserInfo.Initials} at Store {SPOTApp.CurrentStore.NodeNumber})";
                    titleLabel.Text = Title;
                    break;

                // All other modes, such as the auto rack modes, leave Title unset, blank the label
                // and switch the bar to a white background with black text.
                default:
                    navPage.BarBackgroundColor = Color.White;
                    navPage.BarTextColor = Color.Black;
                    titleLabel.Text = string.Empty;
                    break;
            }

            UpdateOrderListInfo();

            // All three handlers read HoldToScan when the event fires, so each press runs exactly
            // one path: toggle on click, or start and stop on press and release.
            ScanButton.Clicked += async (s, e) =>
            {
                if (!SPOTApp.AppSettings.HoldToScan)
                    await ToggleScanningAsync();
            };

            ScanButton.Pressed += async (s, e) =>
            {
                if (SPOTApp.AppSettings.HoldToScan)
                    await StartScanningAsync();
            };

            ScanButton.Released += async (s, e) =>
            {
                if (SPOTApp.AppSettings.HoldToScan)
                    await StopScanningAsync();
            };

            ManualEntry.GestureRecognizers.Add(new TapGestureRecognizer
            {
                Command = new Command(async () =>
                {
                    await ProcessManualEntryAsync();
                })
            });

            // Pushes the order list onto the current Detail stack so that back returns to this
            // page.
            InvoiceListButton.GestureRecognizers.Add(new TapGestureRecognizer
            {
                Command = new Command(async () =>
                {
                    await (Xamarin.Forms.Application.Current.MainPage as MasterDetailPage).Detail.Navigation.PushAsync(new OrderListPage());
                })
            });

            vm = new ScanPageViewModel();
            // The mode selector command sets the list's selected item to its parameter.
            vm.SelectModeCommand = new Command(mode => ItemsListView.SelectedItem = mode);
            vm.PropertyChanged += Vm_PropertyChanged;

            BindingContext = vm;
        }

        /// <summary>
        /// Returning true marks the back press as handled, so only the view model's command decides
        /// what back does.
        /// </summary>
        protected override bool OnBackButtonPressed()
        {
            OnBackPressed.Execute(null);

            return true;
        }

        /// <summary>
        /// Only HeaderExpanded is handled, and it swaps the arrow glyph shown beside the header;
        /// every other property change is ignored.
        /// </summary>
        private void Vm_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if(e.PropertyName == nameof(vm.HeaderExpanded))
            {
                if (vm.HeaderExpanded)
                    HeaderLabelArrow.Text = "ᨈ";
                else
                    HeaderLabelArrow.Text = "ᨆ";
            }
        }

        /// <summary>
        /// Stops the scanner before leaving, so no barcode reaches HandleScanAsync while the manual
        /// entry page is open.
        /// </summary>
        async Task ProcessManualEntryAsync()
        {
            // Stop any scanning currently active:
            await StopScanningAsync();

            string location = RackLocation;

            // Both auto rack modes need a location before manual invoice entry and show the same
            // prompt; RackManual and the other modes go straight through.
            if (ScanMode == ScanMode.RackAutoScan && string.IsNullOrEmpty(RackLocation))
            {
                SPOTApp.PlaySound(Sounds.Error);
                await SPOTApp.DisplayMessageAsync("Location Expected", "Please scan a location before entering invoices.",
                    new[] { new PopupAction("OK", null) }, true);

                return;
            }
            else if (ScanMode == ScanMode.RackAutoPreset && string.IsNullOrEmpty(RackLocation))
            {
                SPOTApp.PlaySound(Sounds.Error);
                await SPOTApp.DisplayMessageAsync("Location Expected", "Please scan a location before entering invoices.",
                    new[] { new PopupAction("OK", null) }, true);

                return;
            }



            // In RackManual the manual page always starts without a location, even if one has been
            // scanned.
            if (ScanMode == ScanMode.RackManual)
                location = string.Empty;

            // Clear submit flag, it's supposed to default to off and only set to true when coming from manual entry page when in slack over short mode.
            ManualSubmitFlag = false; 

            ManualEntryPage manualEntry = new ManualEntryPage(MasterPage, this, location);
            await MasterPage.Detail.Navigation.PushAsync(manualEntry);
        }

        /// <summary>
        /// Clears IsScanning itself before stopping, while StartScanningAsync sets it only when a
        /// provider really started, so a failed start leaves the next tap trying to start again.
        /// </summary>
        async Task ToggleScanningAsync()
        {
            if (IsWorking)
                return;

            IsWorking = true;

            if (IsScanning)
            {
                IsScanning = false;
                await StopScanningAsync();
            }
            else
            {
                await StartScanningAsync();
            }

            IsWorking = false;
        }

        /// <summary>
        /// With Scandit, each decode from the handler's callback goes to HandleScanAsync; with no
        /// handler, IsScanning stays false. ManualOnly starts nothing, but the button still
        /// switches to the pause glyph.
        /// </summary>
        async Task StartScanningAsync()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {
                case BarcodeScanningProvider.Scandit:
                    if (SPOTApp.ScanditHandler != null)
                    {
                        await SPOTApp.ScanditHandler.StartScanning(async (string data, string symbology, int symbolCount) =>
                        {
                            await HandleScanAsync(data);
                        });

                        IsScanning = true;
                    }
                    break;

                case BarcodeScanningProvider.ZXing:
                    ZXScan.IsScanning = true;
                    IsScanning = true;
                    break;

                case BarcodeScanningProvider.ManualOnly:
                    break;
            }

            if(SPOTApp.AppSettings.LargeScanButtonEnabled)
            {
                // The leading space and left padding of 4 shift the pause glyph; StopScanningAsync
                // resets the padding to zero.
                ScanButton.Text = " ▍▍";
                ScanButton.Padding = new Thickness(4, 0, 0, 0);
                ScanButton.FontSize = 15;
            }
            else
            {
                ScanButton.Text = "▍▍";
                ScanButton.FontSize = 10;
                ScanButton.Padding = new Thickness(4, 0, 0, 0);
            }
        }

        /// <summary>
        /// Turns off whichever provider is active, then waits 100 ms before putting back the "+"
        /// glyph sized for the current button setting.
        /// </summary>
        async Task StopScanningAsync()
        {
            switch (SPOTApp.BarcodeScanningProvider)
            {
                case BarcodeScanningProvider.Scandit:
                    SPOTApp.ScanditHandler?.StopScanning();
                    break;

                case BarcodeScanningProvider.ZXing:
                    ZXScan.IsScanning = false;
                    break;

                case BarcodeScanningProvider.ManualOnly:
                    break;
            }

            await Task.Delay(100);
            ScanButton.Padding = new Thickness(0, 0, 0, 0);
            ScanButton.Text = "+";

            if (SPOTApp.AppSettings.LargeScanButtonEnabled)
            {
                ScanButton.FontSize = 21;
            }
            else
            {
                ScanButton.FontSize = 14;
            }
        }

        /// <summary>
        /// Each exit path decides whether scanning resumes. The early returns only restart through
        /// popup callbacks or in continuous non-hold mode, and the fall-through at the end restarts
        /// when continuescanning is still true in continuous mode.
        /// </summary>
        async Task HandleScanAsync(string data)
        {
            bool continuescanning = true;

            // Without continuous mode a scan ends the session: IsScanning is cleared and the
            // button shows the pause glyph until the tail of the method resets it to "+".
            if (!SPOTApp.AppSettings.ContinuousScanMode)
            {
                if (SPOTApp.AppSettings.LargeScanButtonEnabled)
                {
                    ScanButton.Text = " ▍▍";
                    ScanButton.Padding = new Thickness(4, 0, 0, 0);
                    ScanButton.FontSize = 15;
                }
                else
                {
                    ScanButton.Text = "▍▍";
                    ScanButton.FontSize = 10;
                    ScanButton.Padding = new Thickness(4, 0, 0, 0);
                }

                IsScanning = false;
            }

            // Blank or whitespace-only data skips all parsing; it plays the error sound and falls
            // to the restart logic at the end.
            if (!string.IsNullOrEmpty(data) && !string.IsNullOrEmpty(data.Trim()))
            {
                // No invoice yet, we are expecting one:
                if (string.IsNullOrEmpty(InvoiceKey))
                {
                    string invoice = string.Empty;
                    string mnemonic = string.Empty;

                    // The length check keeps Substring(5) meaningful. ".ABCD" alone matches the
                    // first pattern but has length 5, so it fails both checks, then matches Any()
                    // below and ends as an Invalid Scan.
                    if (InvoicePatterns.First().IsMatch(data) && data.Length > 5)
                    {
                        // This is a hard site specification, we are using a hard-defined site.
                        invoice = data.Substring(5);
                        // Characters 1 to 4, the four letters after the dot, are the site mnemonic
                        // compared with the current store.
                        mnemonic = data.Substring(1, 4);
                    }
                    else if (InvoicePatterns.Last().IsMatch(data))
                    {
                        // This is just an invoice number.
                        invoice = data;
                    }

                    if (!string.IsNullOrEmpty(invoice))
                    {
                        // If we get here, we have an unprocessed invoice.
                        // If we are scanning on a rack, update the invoice and save via commit logic:
                        if ((await ShouldSkipLogic(invoice, mnemonic, ScanProcessStep.LocationType)))
                        {
                            if (!SPOTApp.AppSettings.HoldToScan && SPOTApp.AppSettings.ContinuousScanMode)
                                await StartScanningAsync();

                            return;
                        }
                        else
                        {
                            UpdateInvoiceKey(invoice);
                            // A location is already known, so the pair is committed at once, and
                            // the commit's result decides whether continuous scanning resumes.
                            if (!string.IsNullOrEmpty(RackLocation))
                            {
                                continuescanning = await CommitInvoiceScanAsync();
                            }
                            else
                            {
                                // if in product step scan mode, expect location first always.
                                if (ScanMode != ScanMode.RackManual)
                                {
                                    // Outside RackManual the invoice is cleared again, so the next
                                    // scan is read fresh instead of being taken as a location for
                                    // this invoice.
                                    SPOTApp.PlaySound(Sounds.Error);
                                    UpdateInvoiceKey(string.Empty);

                                    await SPOTApp.DisplayMessageAsync("Location Expected", "Please scan a location before scanning invoices.",
                                    new[] { new PopupAction("OK", async () =>
                                    {
                                        if (!SPOTApp.AppSettings.HoldToScan && SPOTApp.AppSettings.ContinuousScanMode)
                                            await StartScanningAsync();
                                    }) }, true);

                                    return;
                                }
                                else
                                {
                                    // Check to see if invoice already has a location assigned via server:

                                    // If so, show it to the user and bail:
                                    string error = await CheckForOtherLocations(invoice, async () =>
                                    {
                                        if (!SPOTApp.AppSettings.HoldToScan && SPOTApp.AppSettings.ContinuousScanMode)
                                            await StartScanningAsync();
                                    });

                                    // "DISPLAYED" means CheckForOtherLocations already showed its
                                    // own prompt; any other non-empty text is shown here. An empty
                                    // result keeps the invoice and waits for a location scan.
                                    if (!string.IsNullOrEmpty(error) && error == "DISPLAYED")
                                        return;

                                    if (!string.IsNullOrEmpty(error))
                                    {
                                        SPOTApp.PlaySound(Sounds.Error);
                                        await ShowErrorMessageAsync(error);

                                        return;
                                    }
                                }
                            }
                        }
                    }
                    else
                    { // <- This is where we check for location:
                        // With no invoice pending, a code that fits no invoice or bag-tag pattern
                        // becomes the location, and nothing is committed yet.
                        if (!InvoicePatterns.Any(pattern => pattern.IsMatch(data)) && !BagTagPatterns.Any(pattern => pattern.IsMatch(data)))
                        {
                            // Assume it is a location:
                            SPOTApp.PlaySound(Sounds.Success);
                            UpdateLocation(data, true);
                        }
                        else
                        {
                            SPOTApp.PlaySound(Sounds.Error);
                            await SPOTApp.DisplayMessageAsync("Invalid Scan", "Location or invoice scan is invalid.",
                            new[] { new PopupAction("OK", async () =>
                            {
                                if (!SPOTApp.AppSettings.HoldToScan && SPOTApp.AppSettings.ContinuousScanMode)
                                    await StartScanningAsync();
                            }) }, true);

                            return;
                        }
                    }
                }
                else if (string.IsNullOrEmpty(RackLocation))
                { // We need a location and we expect it since invoice is already set.

                    // An invoice is pending, so a location-looking code completes the pair and
                    // commits right away, while a second invoice or a bag tag is refused.
                    if (!InvoicePatterns.Any(pattern => pattern.IsMatch(data)) && !BagTagPatterns.Any(pattern => pattern.IsMatch(data)))
                    {
                        // Assume it is a location:
                        UpdateLocation(data, true);
                        continuescanning = await CommitInvoiceScanAsync();
                    }
                    else
                    {
                        SPOTApp.PlaySound(Sounds.Error);
                        await SPOTApp.DisplayMessageAsync("Location Expected", "Please scan a location before scanning another invoice.",
                        new[] { new PopupAction("OK", async () =>
                        {
                            if (!SPOTApp.AppSettings.HoldToScan && SPOTApp.AppSettings.ContinuousScanMode)
                                await StartScanningAsync();
                        }) }, true);

                        return;
                    }
                }
            }
            else
            {
                SPOTApp.PlaySound(Sounds.Error);
            }

            // Continuous scan mode:
            if (continuescanning && SPOTApp.AppSettings.ContinuousScanMode)
            {
                // In continuous mode there is a 750 ms pause before the scanner restarts.
                await Task.Delay(750);
                await StartScanningAsync();
            }
            // Normal Button Scan Mode:
            else
            {
                // Puts the idle "+" glyph back on the button when scanning does not resume.
                ScanButton.Text = "+";
                ScanButton.Padding = new Thickness(0, 0, 0, 0);

                if (SPOTApp.AppSettings.LargeScanButtonEnabled)
                {
                    ScanButton.FontSize = 21;
                }
                else
                {
                    ScanButton.FontSize = 14;
                }
            }
        }

        /// <summary>
        /// Returns true when the caller should drop this invoice. A site-prefixed scan is checked
        /// only by comparing its mnemonic with the current store. A plain invoice is looked up on
        /// the server, and the returned rack locations are matched by name against the store's
        /// configured rack locations. A cancelled lookup returns true silently, and any other
        /// failure clears the invoice and shows the server's message.
        /// </summary>
        async Task<bool> ShouldSkipLogic(string invoice, string mnemonic, string locationType)
        {

            switch (locationType)
            {
                case "Route":
                case "Account Node (Specify)":
                case "Originating Account Node (Site)":
                    if (!string.IsNullOrEmpty(mnemonic))
                    {
                        if (SPOTApp.CurrentStore.NodeMnemonic != mnemonic)
                        {
                            SPOTApp.PlaySound(Sounds.Error);
                            await ShowErrorMessageAsync("Invoice does not belong to current store");
                            return true;
                        }
                    }
                    else
                    {
                        // No store ID is passed here, so the lookup covers the invoice across
                        // stores before the result is filtered to this store's racks.
                        var result = await SPOTApp.APIT.GetOtherInvoices(invoice, null, ScanProcessStep.InstanceID);

                        if (!result.Failed && result.ResultObject != null)
                        {
                            if (!result.ResultObject.Any(inLoc => SPOTApp.CurrentStoreSettings.RackLocations.Any(loc => loc.Name == inLoc.RackLocation)))
                            {
                                SPOTApp.PlaySound(Sounds.Error);
                                await ShowErrorMessageAsync("Invoice does not belong to current store");
                            }
                        }
                        else
                        {
                            if (result.Cancelled)
                            {
                                return true;
                            }

                            SPOTApp.PlaySound(Sounds.Error);
                            UpdateInvoiceKey(string.Empty);
                            await ShowErrorMessageAsync(result.Message);
                            return true;
                        }
                    }
                    break;

                // The reverse rule: the invoice must not belong to the current store, judged by
                // mnemonic or by any matching rack location.
                case "External Account Node (Site)":
                    if (!string.IsNullOrEmpty(mnemonic))
                    {
                        if (SPOTApp.CurrentStore.NodeMnemonic == mnemonic)
                        {
                            SPOTApp.PlaySound(Sounds.Error);
                            await ShowErrorMessageAsync("Invoice belongs to current store");
                            return true;
                        }
                    }
                    else
                    {
                        var result = await SPOTApp.APIT.GetOtherInvoices(invoice, SPOTApp.CurrentStore.InstanceID, ScanProcessStep.InstanceID);

                        if (!result.Failed && result.ResultObject != null)
                        {
                            if (result.ResultObject.Any(inLoc => SPOTApp.CurrentStoreSettings.RackLocations.Any(loc => loc.Name == inLoc.RackLocation)))
                            {
                                SPOTApp.PlaySound(Sounds.Error);
                                await ShowErrorMessageAsync("Invoice belongs to current store");
                                return true;
                            }
                        }
                        else
                        {
                            if (result.Cancelled)
                            {
                                return true;
                            }

                            SPOTApp.PlaySound(Sounds.Error);
                            UpdateInvoiceKey(string.Empty);
                            await ShowErrorMessageAsync(result.Message);
                            return true;
                        }
                    }
                    break;

                // No ownership check for this type; any location type not listed also falls
                // through to false.
                case "All Account Nodes":
                    return false;
            }

            return false;
        }
    }
}
