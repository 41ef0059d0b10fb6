// Stand-in for Scandit's Android barcode picker: it keeps its licence key, scan settings and scanning state. The stand-in device has
// no camera: whoever plays the device hands the picker the barcode it sees (OnBarcodeSeen).
using System.Collections.Generic;
using Android.Content;

namespace ScanditBarcodePicker.Android
{
    public static class ScanditLicense
    {
        public static string AppKey { get; set; }
    }

    public class ScanSettings : Java.Lang.Object
    {
        readonly Dictionary<int, SymbologySettings> symbologies = new Dictionary<int, SymbologySettings>();

        ScanSettings()
        {
        }

        public bool HighDensityModeEnabled { get; set; }

        public static ScanSettings Create() => new ScanSettings();

        public void SetSymbologyEnabled(int symbology, bool enabled) => GetSymbologySettings(symbology).Enabled = enabled;

        public SymbologySettings GetSymbologySettings(int symbology)
        {
            if (!symbologies.TryGetValue(symbology, out var settings))
            {
                symbologies[symbology] = settings = new SymbologySettings();
            }
            return settings;
        }
    }

    public class SymbologySettings : Java.Lang.Object
    {
        readonly HashSet<string> extensions = new HashSet<string>();

        public bool Enabled { get; set; }
        public short[] ActiveSymbolCounts { get; private set; }

        public void SetExtensionEnabled(string extension, bool enabled)
        {
            if (enabled)
            {
                extensions.Add(extension);
            }
            else
            {
                extensions.Remove(extension);
            }
        }

        public void SetActiveSymbolCounts(short[] counts) => ActiveSymbolCounts = counts;
    }

    public class ScanOverlay : Java.Lang.Object
    {
        public bool TorchEnabled { get; private set; }
        public bool VibrateEnabled { get; private set; }
        public bool BeepEnabled { get; private set; }

        public void SetTorchEnabled(bool enabled) => TorchEnabled = enabled;
        public void SetVibrateEnabled(bool enabled) => VibrateEnabled = enabled;
        public void SetBeepEnabled(bool enabled) => BeepEnabled = enabled;
    }

    public interface IScanSession
    {
        IList<Recognition.Barcode> NewlyRecognizedCodes { get; }
    }

    sealed class ScanSession : IScanSession
    {
        public IList<Recognition.Barcode> NewlyRecognizedCodes { get; } = new List<Recognition.Barcode>();
    }

    public interface IOnScanListener
    {
        void DidScan(IScanSession session);
    }

    public class BarcodePicker : global::Android.Views.ViewGroup
    {
        readonly ScanSettings settings;
        IOnScanListener listener;

        public BarcodePicker(Context context, ScanSettings settings) : base(context)
        {
            this.settings = settings;
        }

        public ScanOverlay OverlayView { get; } = new ScanOverlay();
        public bool IsScanning { get; private set; }
        public bool IsPaused { get; private set; }

        public void SetOnScanListener(IOnScanListener listener) => this.listener = listener;

        public void StartScanning()
        {
            IsScanning = true;
            IsPaused = false;
        }

        public void StopScanning()
        {
            IsScanning = false;
            IsPaused = false;
        }

        public void PauseScanning() => IsPaused = IsScanning;

        public void ResumeScanning() => IsPaused = false;

        // The camera sees a barcode: while the picker scans, a code of an enabled symbology is recognised and goes to the listener.
        public bool OnBarcodeSeen(Recognition.Barcode barcode)
        {
            if (!IsScanning || IsPaused || listener == null || !settings.GetSymbologySettings(barcode.Symbology).Enabled)
            {
                return false;
            }
            listener.DidScan(new ScanSession { NewlyRecognizedCodes = { barcode } });
            return true;
        }
    }
}

namespace ScanditBarcodePicker.Android.Recognition
{
    public class Barcode : Java.Lang.Object
    {
        // Symbology bit values (the staff app's default symbology settings use the same ones).
        public const int SymbologyEan13 = 0x1;
        public const int SymbologyEan8 = 0x2;
        public const int SymbologyUpca = 0x4;
        public const int SymbologyUpce = 0x8;
        public const int SymbologyCode128 = 0x10;
        public const int SymbologyCode39 = 0x20;
        public const int SymbologyCode93 = 0x40;
        public const int SymbologyInterleaved2Of5 = 0x80;
        public const int SymbologyQr = 0x100;
        public const int SymbologyDataMatrix = 0x200;
        public const int SymbologyPdf417 = 0x400;
        public const int SymbologyMicroPdf417 = 0x800;

        public string Data { get; set; }
        public string SymbologyName { get; set; }
        public int Symbology { get; set; }
    }
}
