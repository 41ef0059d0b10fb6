/*
 * Holds one string property that starts as an empty string rather than null.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetLocalitySettingsParams
    {
        public string LocalityOverride { get; set; } = string.Empty;
    }
}
