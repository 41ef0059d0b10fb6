/*
 * Pairs a locker unit with two settable flags, Selected and Even, and offers a static factory for
 * building one.
 */
namespace SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit.Models
{
    public class LockerUnitViewModel
    {
        public Core.Services.SPOTAPI.Models.LockerUnit Unit { get; set; }

        public bool Selected { get; set; }

        public bool Even { get; set; }

        /// <summary>
        /// Even always starts false here, whatever the unit; Selected is false when omitted.
        /// </summary>
        public static LockerUnitViewModel Create(Core.Services.SPOTAPI.Models.LockerUnit lockerUnit, bool selected = false)
        {
            LockerUnitViewModel model = new LockerUnitViewModel
            {
                Unit = lockerUnit,
                Selected = selected,
                Even = false
            };
            return model;
        }
    }
}
