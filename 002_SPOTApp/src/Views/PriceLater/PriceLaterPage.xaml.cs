/*
 * Builds a page that shows each price-later item as a bold department/category/item label followed
 * by an editable numeric price entry, with both inserted into the root layout. Each entry is
 * paired with its item instance ID, so the submit handler can read every price back. On submit, it
 * checks that all prices parse as decimals before sending anything. It then sends each price to
 * the API in list order and pops the detail navigation stack once all succeed.
 */
using SPOT.App.Core;
using static SPOT.App.Core.APITChannel;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace SPOT.App.Views.PriceLater
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PriceLaterPage : ContentPage
    {
        /// <summary>
        /// Links an item instance ID to the entry holding its price, so the submit handler reads
        /// each price from the right control.
        /// </summary>
        private class ItemMap
        {
            public Guid ItemInstanceID { get; set; }
            public Telerik.XamarinForms.Input.RadEntry TextBox { get; set; }
        }

        private MasterDetailPage MasterPage;
        private List<PriceLaterItem> Items;

        private List<ItemMap> ItemValues;
        /// <summary>
        /// Items are expected to be non-null; each one adds exactly one label and one entry.
        /// </summary>
        public PriceLaterPage(MasterDetailPage masterPage, List<PriceLaterItem> items, string invoiceKey)
        {
            this.InitializeComponent();
            MasterPage = masterPage;
            Items = items;
            Title = "Resolve Price Laters";
            PriceLaterLabel.Text = string.Concat("Price Later Items for ", invoiceKey);

            SubmitButton.Clicked += async (s, e) => await SubmitChanges();

            //Insert the items into the layout
            int insertionPoint = 1;
            // The cast requires the PrimaryColor resource to be a Color, while the two style
            // lookups use 'as' and simply leave the style null if the resource is not a Style.
            Color borderColor = (Color)Application.Current.Resources["PrimaryColor"];
            Style scannerStyle = Application.Current.Resources["NormalEntryStyle"] as Style;
            Style labelStyle = Application.Current.Resources["NormalLabelStyle"] as Style;
            ItemValues = new List<ItemMap>();
            foreach (var item in Items)
            {
                Label labelDescription = new Label
                {
                    Text = item.DepartmentName + "/" + item.CategoryName + "/" + item.ItemName,
                    FontSize = 18,
                    FontAttributes = FontAttributes.Bold,
                    TextColor = borderColor,
                    HorizontalTextAlignment = Xamarin.Forms.TextAlignment.Start,
                    Margin = new Thickness(20, 10, 20, 10),
                    Style = labelStyle
                };
                // Insertion begins at index 1, so every pair lands after the layout's first child,
                // in item order as label then entry.
                RootStackLayout.Children.Insert(insertionPoint++, labelDescription);

                Telerik.XamarinForms.Input.RadEntry itemScan = new Telerik.XamarinForms.Input.RadEntry
                {
                    Text = string.Format("{0:#.00}", item.Price),
                    TextColor = Color.Black,
                    HorizontalTextAlignment = Xamarin.Forms.TextAlignment.Center,
                    FontSize = 18,
                    Margin = new Thickness(20, 0, 20, 20),
                    Keyboard = Keyboard.Numeric,
                    Style = scannerStyle
                };
                RootStackLayout.Children.Insert(insertionPoint++, itemScan);
                ItemValues.Add(new ItemMap
                {
                    ItemInstanceID = item.ItemInstanceID,
                    TextBox = itemScan
                });
            }
        }

        public async Task SubmitChanges()
        {
            //Now, validate all the scans before sending anything to the server
            foreach (var item in ItemValues)
            {
                // The parsed value is discarded; only whether parsing succeeds matters here.
                decimal dummy = -1;
                if(!decimal.TryParse(item.TextBox.Text, out dummy))
                {
                    //Invalid!
                    SPOTApp.PlaySound(Sounds.Failure);
                    ScanMessage.Text = "One or more prices are invalid. Please re-enter";
                    return;
                }
            }

            //If we made it here, then updates are validated and ready to be sent to the server
            foreach (var item in ItemValues)
            {
                // Parsing here follows the validation pass over the same entries.
                decimal itemPrice = decimal.Parse(item.TextBox.Text);
                var apiResult = await SPOTApp.APIT.InsertPriceLaterScan(item.ItemInstanceID, itemPrice);

                // On the first failure the loop stops, so prices already sent for earlier items
                // stay submitted and later ones are not sent.
                if(apiResult.Failed)
                {
                    SPOTApp.PlaySound(Sounds.Failure);
                    ScanMessage.Text = apiResult.Message;
                    return;
                }
            }

            //If we got here, we're all good!
            SPOTApp.PlaySound(Sounds.Success);

            //Route the user back to the previous page
            await ((FlyoutPage)MasterPage).Detail.Navigation.PopAsync();
        }
    }
}
