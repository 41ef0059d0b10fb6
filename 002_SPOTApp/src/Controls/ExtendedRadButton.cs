using Telerik.XamarinForms.Input;
using Xamarin.Forms;

namespace SPOT.App.Controls
{
    /// <summary>
    /// A button whose touch down and up, passed on by the platform renderer, raise Pressed and Released.
    /// </summary>
    public class ExtendedRadButton : RadButton
    {
        public void OnCustomPressed()
        {
            ((IButtonController)this).SendPressed();
        }

        public void OnCustomReleased()
        {
            ((IButtonController)this).SendReleased();
        }
    }
}
