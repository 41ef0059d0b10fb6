/*
 * Sets up the settings page's three data grids and passes the page's controls to its view model.
 * InitializeGrids installs a cell-tap command on each grid and appends a column of switches bound
 * to each row's Enabled value. OnAppearing reads the view model from BindingContext and stores the
 * grids, scan-setting controls and buttons on it. CellTapUserCommand turns a tap on a cell into
 * the grid's default begin-edit action, so one tap starts editing.
 */
using SPOT.App.ViewModels.Settings;
using Telerik.XamarinForms.DataGrid;
using Telerik.XamarinForms.DataGrid.Commands;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Telerik.XamarinForms.Primitives;

namespace SPOT.App.Views.Settings
{
    public partial class SettingsPage : ContentPage
    {
        void InitializeGrids()
        {
            // Each grid gets its own command instance, because Execute starts the edit through the
            // command service of the grid it was built with.
            AssignableBagGrid.CommandService.RegisterCommand(new CellTapUserCommand(AssignableBagGrid));
            AssignableBagGrid.CommandService.RemoveCommand(CommandIds.CellTapCommand);

            HSLGrid.CommandService.RegisterCommand(new CellTapUserCommand(HSLGrid));
            HSLGrid.CommandService.RemoveCommand(CommandIds.CellTapCommand);

            InvoiceGrid.CommandService.RegisterCommand(new CellTapUserCommand(InvoiceGrid));
            InvoiceGrid.CommandService.RemoveCommand(CommandIds.CellTapCommand);

            // All three grids share this template, and it creates a new Switch for every cell it
            // fills.
            var gridContinuousScanSetting = new DataTemplate(() =>
            {
                var switchButton = new Switch
                {
                    OnColor = (Color)Application.Current.Resources["PrimaryColor"],
                    HorizontalOptions = LayoutOptions.Center
                };

                // The binding is two-way, so flipping a switch writes Enabled back to that row's
                // item.
                switchButton.SetBinding(Switch.IsToggledProperty, new Binding("Enabled", BindingMode.TwoWay));

                return switchButton;
            });

            // The switch column is added in code after the grid's other columns, so it appears
            // after them.
            AssignableBagGrid.Columns.Add(new DataGridTemplateColumn { CellContentTemplate = gridContinuousScanSetting });
            HSLGrid.Columns.Add(new DataGridTemplateColumn { CellContentTemplate = gridContinuousScanSetting });
            InvoiceGrid.Columns.Add(new DataGridTemplateColumn { CellContentTemplate = gridContinuousScanSetting });
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();

            // The BindingContext must already be a SettingsPageVM when the page appears.
            var settingsPageVM = BindingContext as SettingsPageVM;

            // The view model gets the grid controls themselves, not their data, so it can work on
            // the grids directly.
            settingsPageVM.Grids.Add(AssignableBagGrid);
            settingsPageVM.Grids.Add(HSLGrid);
            settingsPageVM.Grids.Add(InvoiceGrid);

            settingsPageVM.ContinuousScanToggle = ContinuousScanToggleButton;
            settingsPageVM.ScanSettingsAccordion = accordion;
            settingsPageVM.ScanSettingsItem = ScanSettingsItem;

            settingsPageVM.BagLearnButton = BagLearn;
            settingsPageVM.BagEnableAllButton = BagEnableAll;
            settingsPageVM.BagDisableAllButton = BagDisableAll;

            settingsPageVM.HSLLearnButton = HSLLearn;
            settingsPageVM.HSLEnableAllButton = HSLEnableAll;
            settingsPageVM.HSLDisableAllButton = HSLDisableAll;

            settingsPageVM.InvoiceLearnButton = InvoiceLearn;
            settingsPageVM.InvoiceEnableAllButton = InvoiceEnableAll;
            settingsPageVM.InvoiceDisableAllButton = InvoiceDisableAll;

            settingsPageVM.SaveSettingsButton = SaveSettingsButton;
        }
    }

    /// <summary>
    /// Starts editing a cell as soon as it is tapped (https://www.telerik.com/forums/editing-is-still-possible-when-editcommand-set-to-false)
    /// </summary>
    public class CellTapUserCommand : DataGridCommand
    {
        /// <summary>
        /// This is the grid whose command service runs the begin-edit action.
        /// </summary>
        RadDataGrid dataGrid;

        public CellTapUserCommand(RadDataGrid dataGrid)
        {
            this.dataGrid = dataGrid;
            // This Id makes the grid send cell taps to this command.
            this.Id = DataGridCommandId.CellTap;
        }

        public override bool CanExecute(object parameter)
        {
            // Only a tapped cell's info is accepted, which keeps the cast in Execute valid.
            return (parameter is DataGridCellInfo);
        }

        public override void Execute(object parameter)
        {
            // The tapped cell is wrapped with a Tap trigger and a null third argument.
            var editContext = new EditContext((DataGridCellInfo)parameter, ActionTrigger.Tap, null);
            dataGrid.CommandService.ExecuteDefaultCommand(DataGridCommandId.BeginEdit, editContext);
        }
    }
}
