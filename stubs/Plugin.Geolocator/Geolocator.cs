// Stand-in for Plugin.Geolocator (a device, not served): reports the position the host gives it, else where the Android
// stand-in device is (the person sets it), or none.
using System;
using System.Threading.Tasks;
using Plugin.Geolocator.Abstractions;

namespace Plugin.Geolocator.Abstractions
{
    public class Position
    {
        public Position(double latitude, double longitude)
        {
            Latitude = latitude;
            Longitude = longitude;
        }

        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }

    public class ListenerSettings
    {
        public bool PauseLocationUpdatesAutomatically { get; set; }
        public bool AllowBackgroundUpdates { get; set; }
    }

    public class GeolocationException : Exception
    {
        public GeolocationException(string message) : base(message) { }
    }

    public interface IGeolocator
    {
        double DesiredAccuracy { get; set; }
        Task<Position> GetLastKnownLocationAsync();
        Task<Position> GetPositionAsync(TimeSpan? timeout = null);
    }
}

namespace Plugin.Geolocator
{
    public class GeolocatorImplementation : IGeolocator
    {
        Position last;
        Position position;

        public double DesiredAccuracy { get; set; }

        // The device's position; null while the device has no fix.
        public Position Position
        {
            get => position ?? (AndroidDevice.Device.Current?.Location is (double latitude, double longitude) ? new Position(latitude, longitude) : null);
            set => position = value;
        }

        public Task<Position> GetLastKnownLocationAsync()
        {
            return Task.FromResult(last);
        }

        public Task<Position> GetPositionAsync(TimeSpan? timeout = null)
        {
            if (Position == null)
                throw new GeolocationException("The position is unavailable.");
            last = new Position(Position.Latitude, Position.Longitude);
            return Task.FromResult(last);
        }
    }

    public static class CrossGeolocator
    {
        static readonly Lazy<GeolocatorImplementation> implementation = new Lazy<GeolocatorImplementation>(() => new GeolocatorImplementation());

        public static IGeolocator Current => implementation.Value;
    }
}
