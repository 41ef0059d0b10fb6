using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Validation;

namespace SPOT.Mobile.Client.Core.UI.Profile.Models
{
    public class PhoneModel
    {
        [NotDefaultValueRequired(ErrorMessage = "Phone_Error_Required")]
        public string Number { get; set; }
        public string PhoneType { get; set; }
        public string PhoneMask { get; set; }

        /// <summary>
        /// Returns string representation of data with masked number
        /// If number is empty or null returns the default string representation
        /// </summary>
        public override string ToString()
        {
            if (!string.IsNullOrEmpty(Number))
                return MaskHelper.PhoneNumber(Number, PhoneMask);

            return base.ToString();
        }
    }
}
