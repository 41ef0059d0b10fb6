using System.Collections.Generic;
using Newtonsoft.Json;

namespace SPOT.App.Core
{
    public class BarcodeSymbology
    {
        public string Name { get; set; }
        /// <summary>Scandit symbology bit value</summary>
        public int Code { get; set; }
        public int MinimumScanLength { get; set; }
        public int MaximumScanLength { get; set; }
        public bool Enabled { get; set; }
        public bool ColorInvertedEnabled { get; set; }

        public BarcodeSymbology(string name, int code, int minimumScanLength, int maximumScanLength, bool enabled, bool colorInvertedEnabled)
        {
            Name = name;
            Code = code;
            MinimumScanLength = minimumScanLength;
            MaximumScanLength = maximumScanLength;
            Enabled = enabled;
            ColorInvertedEnabled = colorInvertedEnabled;
        }
    }

    public class SPOTTracSettings
    {
        public List<BarcodeSymbology> InvoiceSymbologies { get; set; } = new List<BarcodeSymbology>();
        public List<BarcodeSymbology> HSLSymbologies { get; set; } = new List<BarcodeSymbology>();
        public List<BarcodeSymbology> BagSymbologies { get; set; } = new List<BarcodeSymbology>();

        public bool HighDensityCameraMode { get; set; }
        public bool HoldToScan { get; set; }
        public bool LargeScanButtonEnabled { get; set; }
        public bool ContinuousScanMode { get; set; }

        public static List<BarcodeSymbology> GetDefaultSymbologySettings()
        {
            return new List<BarcodeSymbology>
            {
                new BarcodeSymbology("EAN-13", 0x1, 3, 20, true, false),
                new BarcodeSymbology("EAN-8", 0x2, 3, 20, true, false),
                new BarcodeSymbology("UPC-A", 0x4, 3, 20, true, false),
                new BarcodeSymbology("UPC-E", 0x8, 3, 20, true, false),
                new BarcodeSymbology("Code 128", 0x10, 3, 20, true, false),
                new BarcodeSymbology("Code 39", 0x20, 3, 20, true, false),
                new BarcodeSymbology("Code 93", 0x40, 3, 20, true, false),
                new BarcodeSymbology("Interleaved 2 of 5", 0x80, 3, 20, true, false),
                new BarcodeSymbology("QR", 0x100, 3, 20, true, false),
                new BarcodeSymbology("Data Matrix", 0x200, 3, 20, true, false),
                new BarcodeSymbology("PDF417", 0x400, 3, 20, true, false),
            };
        }

        public SPOTTracSettings DeepClone()
        {
            return JsonConvert.DeserializeObject<SPOTTracSettings>(JsonConvert.SerializeObject(this));
        }
    }
}
