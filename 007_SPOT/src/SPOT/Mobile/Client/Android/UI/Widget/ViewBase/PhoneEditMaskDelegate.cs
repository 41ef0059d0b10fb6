using System.Linq;
using SPOT.Mobile.Client.Core.Common;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// Keeps a phone number in the shape of one of the locality's phone masks: the mask the person forced (ForseMask),
    /// else the current Mask while the number still fits it, else the smallest mask that fits.
    /// </summary>
    public class PhoneEditMaskDelegate : EditMaskDelegate
    {
        public PhoneEditMaskDelegate(string[] masks)
        {
            Masks = masks;
        }

        public string[] Masks { get; }

        public string Mask { get; set; }

        public string ForseMask { get; set; }

        protected override string Format(string text)
        {
            var preferredMasks = MaskHelper.GetPreferredMasks(text, Masks);
            if (ForseMask != null)
            {
                Mask = ForseMask;
            }
            else if (Mask == null || !preferredMasks.Contains(Mask))
            {
                Mask = preferredMasks.FirstOrDefault();
            }

            return Mask == null ? text : MaskHelper.PhoneNumber(text, Mask);
        }
    }
}
