/*
 * Lists the address search kinds; the first member is zero.
 */
namespace SPOT.Mobile.Client.Android.UI.Address.Model
{
    public enum AddressSearchTypes
    {
        Google,
        Teologic
    }
}
