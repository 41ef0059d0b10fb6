/*
 * A named preference pair, sent unchanged as a SaveCustomerArgs preference item.
 */
namespace SPOT.Mobile.Client.Core.UI.Profile.Models
{
    public class ProfilePreferenceModel
    {
        public string Name { get; set; }

        public string Value { get; set; }
    }
}
