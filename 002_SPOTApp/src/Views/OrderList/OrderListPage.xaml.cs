/*
 * Lists the current session's scanned invoices in a grid, newest first, and pops up a message with
 * an order's key and rack location whenever a row is selected.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using SPOT.App.Core;
using Telerik.XamarinForms.DataGrid;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace SPOT.App.Views.OrderList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderListPage : ContentPage
    {
        public OrderListPage()
        {
            InitializeComponent();
            Title = "Orders Scanned";
            // The rows are copied once, in reverse, so the last-scanned invoice comes first;
            // invoices added to the session later won't show until the page is rebuilt.
            grid.ItemsSource = new ObservableCollection<ScannedInvoice>(Enumerable.Reverse(SPOTApp.CurrentSession));
            grid.SelectionChanged += async (s, a) =>
                {
                    // Events that only deselect carry no added items, so only a new selection
                    // raises the popup.
                    if (a.AddedItems.Count() > 0)
                    {
                        var si = a.AddedItems.First() as ScannedInvoice;
                        await SPOTApp.DisplayMessageAsync("Order Selected",
                            $"Show detail for {si.InvoiceKey}\r\nAt location {si.RackLocation}",
                            new List<PopupAction> { new PopupAction("OK", null) }, false);
                    }
                };
        }
    }
}
