// Stand-in for the commands of Telerik.XamarinForms.DataGrid (Telerik UI for Xamarin, not served here):
// user commands replace the grid's built-in handling of an action; the built-in CellTap selects the row.
using System.Collections.Generic;
using System.Linq;

namespace Telerik.XamarinForms.DataGrid.Commands
{
    public enum DataGridCommandId { CellTap, BeginEdit, CommitEdit, CancelEdit }

    public enum ActionTrigger { Tap, DoubleTap, Programmatic }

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
            CellInfo = cellInfo;
            TriggerAction = triggerAction;
            Parameter = parameter;
        }

        public DataGridCellInfo CellInfo { get; }
        public ActionTrigger TriggerAction { get; }
        public object Parameter { get; }
    }

    public class DataGridCommandService
    {
        readonly RadDataGrid owner;
        readonly HashSet<DataGridCommandId> builtIn = new HashSet<DataGridCommandId> { DataGridCommandId.CellTap, DataGridCommandId.BeginEdit };

        internal DataGridCommandService(RadDataGrid owner)
        {
            this.owner = owner;
        }

        /// <summary>The cell being edited, set by the built-in BeginEdit.</summary>
        public DataGridCellInfo EditedCell { get; private set; }

        public void RegisterCommand(DataGridCommand command) => owner.Commands.Add(command);

        /// <summary>Drops the grid's built-in handling of the action.</summary>
        public void RemoveCommand(DataGridCommandId id) => builtIn.Remove(id);

        /// <summary>Runs an action: the user commands with its id, else the built-in handling.</summary>
        public void ExecuteCommand(DataGridCommandId id, object parameter)
        {
            var commands = owner.Commands.Where(c => c.Id == id).ToList();
            foreach (var command in commands.Where(c => c.CanExecute(parameter)))
                command.Execute(parameter);
            if (commands.Count == 0)
                ExecuteDefaultCommand(id, parameter);
        }

        public void ExecuteDefaultCommand(DataGridCommandId id, object parameter)
        {
            if (!builtIn.Contains(id))
                return;
            switch (id)
            {
                case DataGridCommandId.CellTap:
                    owner.SelectItem((parameter as DataGridCellInfo)?.Item);
                    break;
                case DataGridCommandId.BeginEdit:
                    if (owner.UserEditMode != DataGridUserEditMode.None)
                        EditedCell = (parameter as EditContext)?.CellInfo;
                    break;
            }
        }
    }
}
