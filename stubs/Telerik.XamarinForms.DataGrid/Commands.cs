// Stand-in for the commands of Telerik.XamarinForms.DataGrid (Telerik UI for Xamarin, not served here):
// user commands replace the grid's built-in handling of an action; the built-in CellTap selects the row.
using System.Collections.Generic;

namespace Telerik.XamarinForms.DataGrid.Commands
{
    public enum DataGridCommandId { CellTap, BeginEdit }

    public enum ActionTrigger { Tap }

    public abstract class DataGridCommand
    {
        public DataGridCommandId Id { get; set; }

        public virtual bool CanExecute(object parameter) => true;

        public virtual void Execute(object parameter) { }
    }

    public class EditContext
    {
        public EditContext(DataGridCellInfo cellInfo, ActionTrigger triggerAction, object parameter)
        {
        }
    }

    public class DataGridCommandService
    {
        readonly RadDataGrid owner;
        readonly HashSet<DataGridCommandId> builtIn = new HashSet<DataGridCommandId> { DataGridCommandId.CellTap, DataGridCommandId.BeginEdit };

        internal DataGridCommandService(RadDataGrid owner)
        {
            this.owner = owner;
        }

        public void RegisterCommand(DataGridCommand command) => owner.Commands.Add(command);

        /// <summary>Drops the grid's built-in handling of the action.</summary>
        public void RemoveCommand(DataGridCommandId id) => builtIn.Remove(id);

        public void ExecuteDefaultCommand(DataGridCommandId id, object parameter)
        {
            // Editing is off in every grid (UserEditMode None): only a tap has built-in handling.
            if (builtIn.Contains(id) && id == DataGridCommandId.CellTap)
                owner.SelectItem((parameter as DataGridCellInfo)?.Item);
        }
    }
}
