/*
 * Plain holder for a group's display name.
 */
namespace SPOT.Mobile.Client.Android.UI.Route.Model
{
    public class ListHeader
    {
        public string GroupName { get; set; }
    }
}
