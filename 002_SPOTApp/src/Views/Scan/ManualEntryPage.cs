using SPOT.App.Core;
using Telerik.XamarinForms.Input;
using Xamarin.Forms;

namespace SPOT.App.Views.Scan
{
    /// <summary>
    /// Typed entry of an invoice (and of its location, when the scan page has none set) for the scan page, which commits them when it shows again.
    /// </summary>
    public class ManualEntryPage : ContentPage
    {
        public ManualEntryPage(MasterDetailPage masterPage, ScanPage parent, string location)
        {
            Title = "Manual Entry";

            var entryStyle = Application.Current.Resources["NormalEntryStyle"] as Style;
            var invoiceEntry = new RadEntry { WatermarkText = "Invoice #", AutomationId = "ManualInvoice", Style = entryStyle };
            var locationEntry = new RadEntry { WatermarkText = "Location", AutomationId = "ManualLocation", Text = location, IsReadOnly = !string.IsNullOrEmpty(location), Style = entryStyle };
            var message = new Label { AutomationId = "ManualMessage", Style = Application.Current.Resources["MessageLabelStyle"] as Style };
            var submitButton = new RadButton { Text = "SUBMIT", AutomationId = "ManualSubmit", Style = Application.Current.Resources["ActionButtonStyle"] as Style };

            submitButton.Clicked += async (s, e) =>
            {
                var invoice = invoiceEntry.Text?.Trim();
                var rackLocation = locationEntry.Text?.Trim();
                if (string.IsNullOrEmpty(invoice) || string.IsNullOrEmpty(rackLocation))
                {
                    SPOTApp.PlaySound(Sounds.Error);
                    message.Text = "Please enter an invoice and a location.";
                    return;
                }

                parent.UpdateInvoiceKey(invoice);
                if (string.IsNullOrEmpty(location))
                {
                    parent.UpdateLocation(rackLocation, true);
                }
                parent.ManualSubmitFlag = true;
                await masterPage.Detail.Navigation.PopAsync();
            };

            Content = new StackLayout
            {
                Padding = new Thickness(20),
                Children = { invoiceEntry, locationEntry, submitButton, message }
            };
        }
    }
}
