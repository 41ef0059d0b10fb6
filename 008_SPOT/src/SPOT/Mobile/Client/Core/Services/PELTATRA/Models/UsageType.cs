namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class UsageType
    {
        public string Name { get; set; }
    }
}
