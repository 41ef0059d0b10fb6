using System.Collections.Generic;
using Telerik.XamarinForms.DataGrid;
using Telerik.XamarinForms.DataGrid.Commands;
using Telerik.XamarinForms.Input;
using Telerik.XamarinForms.Primitives;
using Xamarin.Forms;

namespace SPOT.App.ViewModels.Settings
{
    /// <summary>
    /// Holds the controls of the settings page once it appears.
    /// </summary>
    public class SettingsPageVM : BaseViewModel
    {
        public List<RadDataGrid> Grids { get; } = new List<RadDataGrid>();

        public Switch ContinuousScanToggle { get; set; }
        public StackLayout ScanSettingsAccordion { get; set; }
        public RadExpander ScanSettingsItem { get; set; }

        public RadButton BagLearnButton { get; set; }
        public RadButton BagEnableAllButton { get; set; }
        public RadButton BagDisableAllButton { get; set; }

        public RadButton HSLLearnButton { get; set; }
        public RadButton HSLEnableAllButton { get; set; }
        public RadButton HSLDisableAllButton { get; set; }

        public RadButton InvoiceLearnButton { get; set; }
        public RadButton InvoiceEnableAllButton { get; set; }
        public RadButton InvoiceDisableAllButton { get; set; }

        public RadButton SaveSettingsButton { get; set; }
    }

    /// <summary>
    /// Ids of the grids' built-in commands that the page replaces.
    /// </summary>
    public static class CommandIds
    {
        public const DataGridCommandId CellTapCommand = DataGridCommandId.CellTap;
    }
}
