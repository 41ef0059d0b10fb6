/*
 * Records one scanned invoice with its rack location, processing step, the scanner's initials and
 * user ID, and whether it has been synced.
 */
using System;

namespace SPOT.App.Core
{
    public class ScannedInvoice
    {
        public string InvoiceKey { get; set; }
        public string RackLocation { get; set; }
        public string ProcessingStep { get; set; }
        public string ProcessingStepSpecifier { get; set; }
        public string Initials { get; set; }
        public Guid SPUserID { get; set; }
        public bool IsSynced { get; set; }
    }
}
