/*
 * User is an alias with SignUp's value 0, so the two compare equal; Delivery is 1.
 */
namespace SPOT.Mobile.Client.Android.UI.TermsOfUse
{
    public enum TermsOfUseType
    {
        SignUp,
        User = SignUp,
        Delivery
    }
}
