/*
 * Adapter contract that returns the navigation model at a position, as the interface type rather
 * than T.
 */
namespace SPOT.Mobile.Client.Android.UI.SignUp.Interface
{
    interface IButtomNavigationAdapter<T> where T : IButtomNavigationModel
    {
        IButtomNavigationModel GetByPosition(int position);
    }
}
