/*
 * The possible results of a sign-up submit, with Valid as zero.
 */
namespace SPOT.Mobile.Client.Android.UI.SignUp.Model
{
    public enum SubmitResultState
    {
        Valid,
        Invalid,
        AddressInvalid,
        Offline
    }
}
