/*
 * Plain data holder pairing a method name and description with a type name and description.
 */
namespace SPOT.Mobile.Client.Core.UI.Profile.Models
{
    public class NotificationModel
    {
        public string MethodName { get; set; }
        public string MethodDescription { get; set; }
        public string TypeName { get; set; }
        public string TypeDescription { get; set; }
    }
}
