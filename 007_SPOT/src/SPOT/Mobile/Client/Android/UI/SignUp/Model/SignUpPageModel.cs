namespace SPOT.Mobile.Client.Android.UI.SignUp.Model
{
    public class SignUpPageModel
    {
        public class ButtonPagerNavigatorModel
        {
        }
    }
}
