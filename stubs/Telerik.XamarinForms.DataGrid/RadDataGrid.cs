// Stand-in for Telerik.XamarinForms.DataGrid.RadDataGrid, its columns and styles (Telerik UI for Xamarin, not served here):
// a Forms View that holds rows (ItemsSource), columns, a selection and commands; it draws nothing.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Telerik.XamarinForms.DataGrid.Commands;
using Xamarin.Forms;

namespace Telerik.XamarinForms.DataGrid
{
    public enum DataGridUserEditMode { None, Cell }
    public enum DataGridSelectionUnit { Row, Cell }
    public enum DataGridSelectionMode { None, Single, Multiple }
    public enum DataGridUserGroupMode { Auto, Enabled, Disabled }

    [ContentProperty(nameof(Columns))]
    public class RadDataGrid : View
    {
        public static readonly BindableProperty ItemsSourceProperty =
            BindableProperty.Create(nameof(ItemsSource), typeof(IEnumerable), typeof(RadDataGrid), null,
                propertyChanged: (b, o, n) => ((RadDataGrid)b).selectedItems.Clear());

        readonly List<object> selectedItems = new List<object>();

        public RadDataGrid()
        {
            CommandService = new DataGridCommandService(this);
        }

        public IEnumerable ItemsSource
        {
            get => (IEnumerable)GetValue(ItemsSourceProperty);
            set => SetValue(ItemsSourceProperty, value);
        }

        public ObservableCollection<DataGridColumn> Columns { get; } = new ObservableCollection<DataGridColumn>();
        public ObservableCollection<DataGridCommand> Commands { get; } = new ObservableCollection<DataGridCommand>();
        public DataGridCommandService CommandService { get; }

        public bool AutoGenerateColumns { get; set; } = true;
        public DataGridUserEditMode UserEditMode { get; set; }
        public DataGridSelectionUnit SelectionUnit { get; set; }
        public DataGridSelectionMode SelectionMode { get; set; } = DataGridSelectionMode.Single;
        public DataGridUserGroupMode UserGroupMode { get; set; }
        public DataGridBorderStyle AlternateRowBackgroundStyle { get; set; }
        public DataGridBorderStyle SelectionStyle { get; set; }

        public event EventHandler<DataGridSelectionChangedEventArgs> SelectionChanged;

        /// <summary>Selects a row of ItemsSource, as a tap on it does.</summary>
        public void SelectItem(object item)
        {
            if (SelectionMode == DataGridSelectionMode.None || ItemsSource == null || !ItemsSource.Cast<object>().Contains(item))
                return;
            var removed = SelectionMode == DataGridSelectionMode.Single ? selectedItems.ToList() : new List<object>();
            foreach (var r in removed)
                selectedItems.Remove(r);
            selectedItems.Add(item);
            SelectionChanged?.Invoke(this, new DataGridSelectionChangedEventArgs(new[] { item }, removed));
        }
    }

    public class DataGridSelectionChangedEventArgs : EventArgs
    {
        public DataGridSelectionChangedEventArgs(IEnumerable<object> addedItems, IEnumerable<object> removedItems)
        {
            AddedItems = addedItems;
            RemovedItems = removedItems;
        }

        public IEnumerable<object> AddedItems { get; }
        public IEnumerable<object> RemovedItems { get; }
    }

    public class DataGridCellInfo
    {
        public DataGridCellInfo(object item, DataGridColumn column)
        {
            Item = item;
            Column = column;
        }

        public object Item { get; }
        public DataGridColumn Column { get; }
    }

    public abstract class DataGridColumn
    {
        public string HeaderText { get; set; }
    }

    public class DataGridTextColumn : DataGridColumn
    {
        public string PropertyName { get; set; }
        public DataGridColumnHeaderStyle HeaderStyle { get; set; }
        public DataGridTextCellStyle CellContentStyle { get; set; }
    }

    public class DataGridTemplateColumn : DataGridColumn
    {
        public DataTemplate CellContentTemplate { get; set; }
    }

    public class DataGridBorderStyle
    {
        public Color BackgroundColor { get; set; }
        public Color BorderColor { get; set; }
        public Thickness BorderThickness { get; set; }
    }

    public class DataGridColumnHeaderStyle
    {
        public Color OptionsButtonTextColor { get; set; }
        public Color BorderColor { get; set; }
        public Thickness BorderThickness { get; set; }
        public FontAttributes TextFontAttributes { get; set; }
        public double TextFontSize { get; set; }
        public TextAlignment VerticalTextAlignment { get; set; }
    }

    public class DataGridTextCellStyle
    {
        public Color TextColor { get; set; }
        public double FontSize { get; set; }
        public Color SelectedTextColor { get; set; }
    }
}
