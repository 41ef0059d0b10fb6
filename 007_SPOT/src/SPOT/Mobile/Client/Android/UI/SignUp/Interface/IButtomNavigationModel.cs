/*
 * Contract for one sign-up page in bottom navigation. It holds the page's layout resource, the
 * shared sign-up model and the navigator buttons, plus a read-only result state to display.
 */
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Android.UI.SignUp.Interface
{
    public interface IButtomNavigationModel
    {
        int ViewResourceId { get; set; }
        SignUpModel Model { get; set; }
        SignUpPageModel.ButtonPagerNavigatorModel ButtonPagerNavigator { get; set; }
        SubmitResultState StateResultForShow { get; }
    }
}
