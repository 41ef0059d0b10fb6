// Stand-in for Plugin.DeviceInfo (not served): describes the machine it runs on in place of a mobile device.
using System;
using System.Runtime.InteropServices;

namespace Plugin.DeviceInfo
{
    public static class CrossDeviceInfo
    {
        public static DeviceInfoImplementation Current { get; } = new DeviceInfoImplementation();
    }

    public class DeviceInfoImplementation
    {
        public string Id => Environment.MachineName;
        public string DeviceName => Environment.MachineName;
        public string Manufacturer => RuntimeInformation.OSDescription;
        public string Model => RuntimeInformation.OSArchitecture.ToString();
        public string Version => Environment.OSVersion.VersionString;
    }
}
