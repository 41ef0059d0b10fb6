/*
 * Instruction texts and mode flags that decide which instruction fields are shown and whether they
 * can be edited.
 */
namespace SPOT.Mobile.Client.Android.UI.Profile.Model
{
    public class ProfileSpecialInstructionsModel
    {
        public string PickupSpecialInstruction { get; set; }
        public string DeliverySpecialInstruction { get; set; }
        public string CleaningInstructions { get; set; }
        public bool IsCounter { get; set; }
        public bool IsEditMode { get; set; }
        public bool IsDeliveryOnDemand { get; set; }
        public bool IsPickupOnDemand { get; set; }
    }
}
