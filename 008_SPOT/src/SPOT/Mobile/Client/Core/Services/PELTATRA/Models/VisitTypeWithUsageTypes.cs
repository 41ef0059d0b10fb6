using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class VisitTypeWithUsageTypes
    {
        public string VisitType { get; set; }
        public List<UsageType> UsageTypes { get; set; }
    }
}
