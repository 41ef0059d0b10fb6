using System.Linq;
using System.Text.RegularExpressions;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.UI.Profile.Models;

namespace SPOT.Mobile.Client.Core.Common.Validation
{
    public static class PhoneValidation
    {
        /// <summary>
        /// True when the number fills one of the locality's phone masks exactly ("*" takes anything).
        /// An empty number is left to the required check.
        /// </summary>
        public static bool DoesPhoneMatchAvailableMask(AppSettings settings, PhoneModel phone)
        {
            if (string.IsNullOrEmpty(phone?.Number))
            {
                return true;
            }

            var masks = settings.System.Locality.PhoneMasks.Items.Select(m => (string)m.Mask.Value).Where(m => !string.IsNullOrEmpty(m));
            return masks.Any(mask => DoesPhoneMatchMask(phone.Number, mask));
        }

        private static bool DoesPhoneMatchMask(string number, string mask)
        {
            if (MaskHelper.IsDoNothingMask(mask))
            {
                return true;
            }

            var chars = Regex.Replace(number, "[^a-zA-Z0-9]", string.Empty);
            var placeholders = mask.Count(c => c == '#' || c == '?');

            return chars.Length == placeholders && MaskHelper.PhoneNumber(chars, mask).Length == mask.Length;
        }
    }
}
