/*
 * Holds one allowed state as a key paired with a display name.
 */
namespace SPOT.Mobile.Client.Core.UI.Address.Models
{
    public class StateModel
    {
        public string Key { set; get; }

        public string Name { set; get; }
    }
}
