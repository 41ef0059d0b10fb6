/*
 * Holds the scan page's bindable state: a title, a header expansion flag, two command properties
 * and a list of three scan modes. The constructor fills the mode list once, and each entry pairs
 * display text with a short ID.
 */
using System.Collections.ObjectModel;
using Xamarin.Forms;

using SPOT.App.ViewModels;
using Newtonsoft.Json;
using System.Net.Http;
using SPOT.App.Models;
using Plugin.DeviceInfo;

namespace SPOT.App.Views.Scan
{
    public class ScanPageViewModel : BaseViewModel
    {
        private Command _backCommand;
        public Command BackCommand { get => _backCommand; set => SetProperty(ref _backCommand, value); }

        private Command _infoCommand;
        public Command InfoCommand { get => _infoCommand; set => SetProperty(ref _infoCommand, value); }

        private bool _headerExpanded;
        public bool HeaderExpanded { get => _headerExpanded; set => SetProperty(ref _headerExpanded, value); }


        /// <summary>
        /// Filled in a fixed order (manual, auto, preset), so a view bound to it lists the modes in
        /// that order.
        /// </summary>
        public ObservableCollection<ItemTitleAndDescription> Items { get; set; }
        public Command SelectModeCommand { get; set; }
        public ScanPageViewModel()
        {
            Title = "Rack Packaged Orders";
            Items = new ObservableCollection<ItemTitleAndDescription>();

            // ID is the title without spaces, while Title and Description hold the text users see.
            Items.Add(new ItemTitleAndDescription() { Title = "Manual Scan", Description = "Scan both Invoice and Location each time", ID = "ManualScan" });
            Items.Add(new ItemTitleAndDescription() { Title = "Auto Scan", Description = "Scan invoice to the same location until a new location is scanned", ID = "AutoScan" });
            Items.Add(new ItemTitleAndDescription() { Title = "Auto Preset", Description = "Scan Invoices to the same location", ID = "AutoPreset" });
        }

    }
}
