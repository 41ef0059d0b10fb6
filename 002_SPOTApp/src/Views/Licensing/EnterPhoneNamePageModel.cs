/*
 * Exposes a phone name and a next-step command as properties, each stored in its backing field
 * through the base class's SetProperty.
 */
using SPOT.App.ViewModels;
using Xamarin.Forms;

namespace SPOT.App.Views.Licensing
{
    public class EnterPhoneNamePageModel : BaseViewModel
    {
        string honeName;
        Command nextCommand;
        public string PhoneName
        {
            get { return honeName; }
            set { SetProperty(ref honeName, value); }

        }

        /// <summary>
        /// Nothing in this class creates the command, so a caller must assign it.
        /// </summary>
        public Command NextCommand {
            get { return nextCommand; }
            set { SetProperty(ref nextCommand, value); }
        }

    }
}
