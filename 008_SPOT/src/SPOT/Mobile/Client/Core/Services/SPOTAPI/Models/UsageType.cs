/*
 * A usage type holding only its name.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class UsageType
    {
        public string Name { get; set; }
    }
}
