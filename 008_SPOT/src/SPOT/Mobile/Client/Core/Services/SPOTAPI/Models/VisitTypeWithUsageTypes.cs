/*
 * Pairs a visit type, held as a string rather than VisitType, with its usage types.
 */
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class VisitTypeWithUsageTypes
    {
        public string VisitType { get; set; }
        public List<UsageType> UsageTypes { get; set; }
    }
}
