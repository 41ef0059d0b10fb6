/*
 * Lets the user edit scanner settings and save them. The constructor takes the value returned by
 * SPOTApp.AppSettings.DeepClone() and binds its three barcode symbology lists (invoice, HSL and
 * bag) to three data grids. Each grid has Learn, Enable All and Disable All buttons; ButtonMap
 * links every button to its grid and list, so three shared handlers serve all nine buttons. Edits
 * change only the page's Settings object until Save, which puts it back in SPOTApp.AppSettings and
 * writes it to the database.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SPOT.App.Views.Scan;
using SPOT.App.ViewModels.Settings;
using Telerik.XamarinForms.Input;
using Telerik.XamarinForms.DataGrid;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using SPOT.App.Core;

namespace SPOT.App.Views.Settings
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SettingsPage : ContentPage
    {
        /// <summary>
        /// Holds the value from DeepClone(); the grids and handlers change it, and it becomes
        /// SPOTApp.AppSettings only when Save is tapped.
        /// </summary>
        SPOTTracSettings Settings;
        /// <summary>
        /// Maps each button to the grid it refreshes and the list it changes; a sender that is not
        /// in the map makes the lookup throw KeyNotFoundException.
        /// </summary>
        Dictionary<RadButton, (RadDataGrid, List<BarcodeSymbology>)> ButtonMap = new Dictionary<RadButton, (RadDataGrid, List<BarcodeSymbology>)>();

        public SettingsPage()
        {
            InitializeComponent();
            InitializeGrids();
            BindingContext = new SettingsPageVM();

            this.Title = "Settings";

            Settings = SPOTApp.AppSettings.DeepClone();

            ContinuousScanToggleButton.IsToggled = Settings.ContinuousScanMode;

            // The grid shows the same list object that ButtonMap stores, so changing Enabled
            // through either one changes what the grid shows.
            InvoiceGrid.ItemsSource = Settings.InvoiceSymbologies;
            InvoiceGrid.Commands.Add(new CellTapUserCommand(InvoiceGrid));
            InvoiceLearn.Clicked += Learn_Clicked;
            InvoiceEnableAll.Clicked += EnableAll;
            InvoiceDisableAll.Clicked += DisableAll;

            ButtonMap.Add(InvoiceLearn, (InvoiceGrid, Settings.InvoiceSymbologies));
            ButtonMap.Add(InvoiceEnableAll, (InvoiceGrid, Settings.InvoiceSymbologies));
            ButtonMap.Add(InvoiceDisableAll, (InvoiceGrid, Settings.InvoiceSymbologies));

            HSLGrid.ItemsSource = Settings.HSLSymbologies;
            HSLGrid.Commands.Add(new CellTapUserCommand(HSLGrid));
            HSLLearn.Clicked += Learn_Clicked;
            HSLEnableAll.Clicked += EnableAll;
            HSLDisableAll.Clicked += DisableAll;
            ButtonMap.Add(HSLLearn, (HSLGrid, Settings.HSLSymbologies));
            ButtonMap.Add(HSLEnableAll, (HSLGrid, Settings.HSLSymbologies));
            ButtonMap.Add(HSLDisableAll, (HSLGrid, Settings.HSLSymbologies));

            AssignableBagGrid.ItemsSource = Settings.BagSymbologies;
            AssignableBagGrid.Commands.Add(new CellTapUserCommand(AssignableBagGrid));
            BagLearn.Clicked += Learn_Clicked;
            BagEnableAll.Clicked += EnableAll;
            BagDisableAll.Clicked += DisableAll;
            ButtonMap.Add(BagLearn, (AssignableBagGrid, Settings.BagSymbologies));
            ButtonMap.Add(BagEnableAll, (AssignableBagGrid, Settings.BagSymbologies));
            ButtonMap.Add(BagDisableAll, (AssignableBagGrid, Settings.BagSymbologies));

            // Only ContinuousScanMode comes from the page; HighDensityCameraMode,
            // LargeScanButtonEnabled and HoldToScan are set to fixed values on every save,
            // whatever they were before.
            SaveSettingsButton.Clicked += async (s, e) =>
            {
                Settings.HighDensityCameraMode = false;
                Settings.LargeScanButtonEnabled = true;
                Settings.ContinuousScanMode = ContinuousScanToggleButton.IsToggled;
                Settings.HoldToScan = false;

                // The in-memory settings are replaced first, and the same object is then stored
                // under the "SPOTTracSettings" key and logged.
                SPOTApp.AppSettings = Settings;
                await SPOTApp.DB.SetValueAsync("SPOTTracSettings", Settings);
                SPOTApp.Diagnostics.TrackEvent("Settings Saved", new Dictionary<string, string>
                {
                    { "ContinuousScanMode", $"{Settings.ContinuousScanMode}" },
                    { "HoldToScan", $"{Settings.HoldToScan}" },
                    { "LargeScanButton", $"{Settings.LargeScanButtonEnabled}" },
                    { "HighDensityMode", $"{Settings.HighDensityCameraMode}" }
                });
                await SPOTApp.DisplayMessageCloseNoAction("Settings Saved", "Connect Mobile settings saved successfully.", false);
            };
        }

        void Learn_Clicked(object sender, EventArgs e)
        {
            if (SPOTApp.AppLicense != null)
            {
                // License type "R" selects SCANDIT; any other type, or no license at all, selects
                // ZXING.
                SPOTApp.BarcodeScanningProvider = SPOTApp.AppLicense.LicenseType != "R" ? BarcodeScanningProvider.ZXING : BarcodeScanningProvider.SCANDIT;
            }
            else
            {
                SPOTApp.BarcodeScanningProvider = BarcodeScanningProvider.ZXING;
            }
            var button = sender as RadButton;

            var list = ButtonMap[button].Item2;
            var grid = ButtonMap[button].Item1;
            // The callback gets the learn result and a code. Result 1 enables the list entry whose
            // Code matches; result 2 needs no change here; any result just reloads the grid.
            LearnScanPage p = new LearnScanPage(list, (result, name, code) =>
            {
                switch (result)
                {
                    case 1:
                    {
                        list.FirstOrDefault(s=> s.Code == code).Enabled = true;
                        break;
                    }

                    case 2:
                    {
                        // The learn page has added it to the list already.
                        break;
                    }
                }

                // The list is the same object as before, so ItemsSource is cleared first to make
                // the grid reload its rows from the changed entries.
                grid.ItemsSource = null;
                grid.ItemsSource = list;

            });

            // The title is picked by comparing grid references; a grid that matches none of the
            // three keeps LearnScanPage's own title.
            if (grid == InvoiceGrid)
            {
                p.TitleValue = "Learn Invoice Symbologies";
            }

            if (grid == HSLGrid)
            {
                p.TitleValue = "Learn Hsl Symbologies";
            }

            if (grid == AssignableBagGrid)
            {
                p.TitleValue = "Learn Bag Symbologies";
            }

            // Back on the learn page pops it and returns to this page.
            p.OnBackPressed = new Xamarin.Forms.Command(() =>
            {
                Navigation.PopAsync();
            });
            Navigation.PushAsync(p);
        }

        /// <summary>
        /// Clears Enabled on every symbology in the list mapped to the tapped button, then reloads
        /// that grid the same way Learn_Clicked does.
        /// </summary>
        void DisableAll(object s, EventArgs e)
        {
            var button = s as RadButton;
            foreach (var symbology in ButtonMap[button].Item2)
            {
                symbology.Enabled = false;
            }

            var grid = ButtonMap[button].Item1;
            grid.ItemsSource = null;
            grid.ItemsSource = ButtonMap[button].Item2;
        }

        /// <summary>
        /// Sets Enabled on every entry of the mapped list and reloads the grid; nothing is saved
        /// until the Save button is tapped.
        /// </summary>
        void EnableAll(object s, EventArgs e)
        {
            var button = s as RadButton;
            foreach (var symbology in ButtonMap[button].Item2)
            {
                symbology.Enabled = true;
            }

            var grid = ButtonMap[button].Item1;
            grid.ItemsSource = null;
            grid.ItemsSource = ButtonMap[button].Item2;
        }
    }
}
