using System.Collections.ObjectModel;
using SPOT.App.Core;
using Xamarin.Forms;

namespace SPOT.App.ViewModels
{
    public class ItemsViewModel : BaseViewModel
    {
        string listTitle;
        public string ListTitle
        {
            get { return listTitle; }
            set { SetProperty(ref listTitle, value); }
        }

        public ObservableCollection<SelectionItem> Items { get; set; } = new ObservableCollection<SelectionItem>();

        public Command LoadItemsCommand { get; set; }

        public ItemsViewModel()
        {
            // The items are handed in by whoever opens the list; an empty list has nothing more to load.
            LoadItemsCommand = new Command(() => { });
        }
    }
}
