/*
 * Kinds of slider page; Default is zero, so it is the default value.
 */
namespace SPOT.Mobile.Client.Android.UI.Login.Model
{
    public enum SliderPageModelType
    {
        Default,
        Main
    }
}
