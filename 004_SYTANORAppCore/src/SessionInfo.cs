/*
 * Holds store identity and per-store settings as plain data: process steps, rack locations,
 * wholesalers and auto-apply event names with their routes. A new StoreSettings starts with empty
 * lists and empty event strings rather than nulls, and a new RackLocationPadToDigits starts at 4.
 */
using System;
using System.Collections.Generic;

namespace SPOT.App.Core
{
    public class StoreInfo
    {
        public Guid InstanceID { get; set; }
        public string Name { get; set; }
        public string NodeKey { get; set; }
        public string NodeNumber { get; set; }
        public string NodeMnemonic { get; set; }
        public Guid SPLocalityNodeID { get; set; }
    }

    public class StoreSettings
    {
        public List<ProcessStep> ProcessSteps = new List<ProcessStep>();
        public bool HSLLookupNumericOnly = false;
        public List<RackLocation> RackLocations = new List<RackLocation>();
        public int RackLocationPadToDigits = 4;

        public List<string> Wholesalers = new List<string>();

        public bool ShowOtherRackLocations;
        public bool WarnIfAlreadyRacked;

        public string AutoARApplyEvent = String.Empty;
        public string AutoARApplyEventRoute = String.Empty;
        public string AutoCCApplyEvent = String.Empty;
        public string AutoCCApplyEventRoute = String.Empty;
    }

    /// <summary>
    /// A named processing step that can require a location entry and carries a status name and
    /// location type.
    /// </summary>
    public class ProcessStep
    {
        public Guid InstanceID;
        public string Name;
        public bool RequireLocationEntry;
        public string InternalStatusName;
        public string LocationType;
    }

    /// <summary>
    /// A rack location with a name, a location type and a rack prefix flag.
    /// </summary>
    public class RackLocation
    {
        public string Name;
        public string LocationType;
        public bool UseRackPrefix;
    }
}
