namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class GetLocalitySettingsParams
    {
        public string LocalityOverride { get; set; } = string.Empty;
    }
}
