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
    public enum DataGridUserEditMode { None }
    public enum DataGridSelectionUnit { Row }
    public enum DataGridSelectionMode { None, Single }
    public enum DataGridUserGroupMode { Disabled }

    [ContentProperty(nameof(Columns))]
    public class RadDataGrid : View
    {
        public static readonly BindableProperty ItemsSourceProperty =
            BindableProperty.Create(nameof(ItemsSource), typeof(IEnumerable), typeof(RadDataGrid), null);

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
            SelectionChanged?.Invoke(this, new DataGridSelectionChangedEventArgs(new[] { item }));
        }
    }

    public class DataGridSelectionChangedEventArgs : EventArgs
    {
        public DataGridSelectionChangedEventArgs(IEnumerable<object> addedItems)
        {
            AddedItems = addedItems;
        }

        public IEnumerable<object> AddedItems { get; }
    }

    public class DataGridCellInfo
    {
        public DataGridCellInfo(object item)
        {
            Item = item;
        }

        public object Item { get; }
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
