using System.Collections.ObjectModel;
using SPOT.App.ViewModels;
using Xamarin.Forms;

namespace SPOT.App.Views.Licensing
{
    public class LicenseInfoPageModel : BaseViewModel
    {
        string subTitle;
        public string SubTitle
        {
            get { return subTitle; }
            set { SetProperty(ref subTitle, value); }
        }

        string message;
        public string Message
        {
            get { return message; }
            set { SetProperty(ref message, value); }
        }

        string nextButtonString;
        public string NextButtonString
        {
            get { return nextButtonString; }
            set { SetProperty(ref nextButtonString, value); }
        }

        ObservableCollection<string> information = new ObservableCollection<string>();
        public ObservableCollection<string> Information
        {
            get { return information; }
            set { SetProperty(ref information, value); }
        }

        Command backCommand;
        public Command BackCommand
        {
            get { return backCommand; }
            set { SetProperty(ref backCommand, value); }
        }

        Command nextCommand;
        public Command NextCommand
        {
            get { return nextCommand; }
            set { SetProperty(ref nextCommand, value); }
        }

        bool titleVisible;
        public bool TitleVisible
        {
            get { return titleVisible; }
            set { SetProperty(ref titleVisible, value); }
        }
    }
}
