/*
 * Shows a titled list of selection items and passes the key of a tapped item to an async handler
 * supplied by the caller. Optional delegates let the caller decide what the back button and page
 * hiding do. The constructor copies the items into the view model before binding it. It also fills
 * a license banner based on the stored license type. Tapping that banner registers a license
 * change, clears the cached license and pushes the license page onto the detail navigation of the
 * master-detail page.
 */
using SPOT.App.Core;
using SPOT.App.ViewModels;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;



namespace SPOT.App.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class ItemsPage : ContentPage
    {

        readonly ItemsViewModel vm;
        readonly Func<string, Task> SelectionHandler;
        readonly Func<bool> BackHandler;
        readonly Action HideHandler;
        readonly MasterDetailPage MasterPage;

        public ItemsPage(MasterDetailPage masterPage, string title, string listTitle, IEnumerable<SelectionItem> items, Func<string,Task> handler, Func<bool> backHandler = null, Action hideHandler = null)
        {
            InitializeComponent();



            vm = new ItemsViewModel()
            {
                Title = title,
                ListTitle = listTitle,
                Items = new System.Collections.ObjectModel.ObservableCollection<SelectionItem>()
            };

            // When items is null the list stays empty, and OnAppearing then runs the load command.
            if (items!=null)
            { 
                foreach(var i in items)
                {
                    vm.Items.Add(i);
                }
            }
            SelectionHandler = handler;
            BackHandler = backHandler;
            HideHandler = hideHandler;
            MasterPage = masterPage;

            // UpdateLicenseInfo is async void and is not awaited, so the trial text may be set
            // after BindingContext is assigned.
            UpdateLicenseInfo();
            BindingContext = vm;


        }


        async void UpdateLicenseInfo()
        {
            if(SPOTApp.AppLicense.LicenseType == "T") {
                //Get when the trial was created at first if it does not exist create it
                DateTime resultTime = DateTime.Now;
                // If no activation time is stored, the current time is saved and used, so the
                // first run shows the full trial duration.
                DBTypedResult<DateTime> result = SPOTApp.DB.GetValue<DateTime>("LicenseActivation");
                if(result.Status != DBResultStatus.Success)
                {
                    await SPOTApp.DB.SetValueAsync("LicenseActivation", DateTime.Now);
                } else
                {
                    resultTime = result.Result;   
                }
                // For example, a 30-day maximum with activation 12 whole days ago shows 18 days
                // left. Once the limit has passed, the number is negative.
                Messagelabel.Text = $"You have {SPOTApp.AppLicense.MaximumDurationDays - DateTime.Now.Subtract(resultTime).Days} days left on your trial period.";
                InfoFrame.IsVisible = true;
            }
            else if (SPOTApp.AppLicense.LicenseType == "R")
            {
                Messagelabel.Text = $"You are currently using the limited license.";
                LicenseActionLabel.Text = "To access all features click here to upgrade";
                InfoFrame.IsVisible = true;
            } else
            {
                InfoFrame.IsVisible = false;
            }
        }


        async void OnItemSelected(object sender, SelectedItemChangedEventArgs args)
        {
            if (!(args.SelectedItem is SelectionItem item))
            {
                return;
            }

            await SelectionHandler?.Invoke(item.LexicalKey);

            // Clearing the selection lets the same row be tapped again and raise the event once
            // more.
            ItemsListView.SelectedItem = null;
        }

        async void AddItem_Clicked(object sender, EventArgs e)
        {
            await SPOTApp.DisplayMessageAsync("On Its Way!", "Customization of this menu with more features is coming soon!",
                new PopupAction[] { new PopupAction("Close",null) }, false);
        }

        protected override bool OnBackButtonPressed()
        {
            if (BackHandler != null)
            {
               // Returning true marks the back press as handled. Without a handler, false leaves
               // the platform's default behaviour in place.
               return BackHandler.Invoke();
            }
            return false;
        }

        protected override void OnDisappearing()
        {
            base.OnDisappearing();
            try
            {
                // Any exception from the hide handler is swallowed here, so it does not propagate
                // out of OnDisappearing.
                HideHandler?.Invoke();
            }
            catch
            {

            }
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();

            NavigationPage.SetHasNavigationBar(this, true);
            // Loading runs only while the list is empty, so returning to the page does not reload
            // or duplicate the items.
            if (vm?.Items.Count == 0)
                vm?.LoadItemsCommand.Execute(null);
        }

        async void LicenseAction_Tapped(object sender, EventArgs e)
        {
            await SPOTApp.APIT.RegisterDeviceLicense(SPOTApp.AppLicense.LicenseType, "V");
            // The cached license is cleared after registration, before the license page is shown.
            SPOTApp.AppLicense = null;
            await MasterPage.Detail.Navigation.PushAsync(new Licensing.LicensePage());
        }

    }
}
