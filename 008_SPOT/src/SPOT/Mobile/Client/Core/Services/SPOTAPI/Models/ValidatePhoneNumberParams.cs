/*
 * Holds a phone number and an optional integer mode, both settable.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class ValidatePhoneNumberParams
    {
        public string PhoneNumber { get; set; }
        /// <summary>
        /// Nullable, so the mode can be left unset.
        /// </summary>
        public int? Mode { get; set; }
    }
}
