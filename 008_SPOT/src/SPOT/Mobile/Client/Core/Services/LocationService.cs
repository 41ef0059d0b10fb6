/*
 * Reads the device position through the Geolocator plugin and keeps a fallback copy of the last
 * good fix, both in memory and in local storage record 0. GetCurrentLocation saves each successful
 * fix through StoreLastKnownLocation. GetLastKnownLocation falls back to
 * GetStoredLastKnownLocation when the plugin cancels or fails.
 */
using System;
using System.Threading.Tasks;
using Plugin.Geolocator;
using Plugin.Geolocator.Abstractions;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Data.Infrastructure;

namespace SPOT.Mobile.Client.Core.Services
{
    public class LocationService
    {
        private readonly DB _db;
        private readonly ILog _logger;
        private readonly IGeolocator _geolocator;

        private readonly ListenerSettings _listenerSettings = new ListenerSettings
        {
            PauseLocationUpdatesAutomatically = false,
            AllowBackgroundUpdates = false
        };

        /// <summary>
        /// In-memory copy of the stored location; null means it has not been loaded yet or nothing
        /// was stored.
        /// </summary>
        private GeoLocation _lastKnownLocation;

        public LocationService(DB db, ILog logger)
        {
            _db = db;
            _logger = logger;
            // If the plugin cannot be reached, only the message is logged and _geolocator stays
            // null.
            try
            {
                _geolocator = CrossGeolocator.Current;
                _geolocator.DesiredAccuracy = 10;
            }
            catch (Exception ex)
            {
                _logger.Error(ex.Message);
            }
        }

        public async Task GetLastKnownLocation(Action<GeoLocation> completionHandler)
        {
            try
            {
                var position = await _geolocator.GetLastKnownLocationAsync();
                // A null position invokes no handler at all, so a caller waiting on the callback
                // gets nothing for that case.
                if (position != null)
                {
                    var gl = new GeoLocation {Latitude = position.Latitude, Longitude = position.Longitude};

                    completionHandler?.Invoke(gl);
                }
            }
            catch (TaskCanceledException)
            {
                // On cancellation or a geolocation error, the stored fix is used instead; this is
                // GeoLocation.Empty if none was ever saved.
                var location = GetStoredLastKnownLocation();
                completionHandler?.Invoke(location);
            }
            catch (GeolocationException)
            {
                var location = GetStoredLastKnownLocation();
                completionHandler?.Invoke(location);
            }
        }

        public async Task GetCurrentLocation(Action<GeoLocation> completionHandler)
        {
            try
            {
                // Waits at most 10 seconds. On cancellation or an error, the handler gets
                // GeoLocation.Empty and nothing is stored, so the previous stored fix survives.
                var position = await _geolocator.GetPositionAsync(TimeSpan.FromSeconds(10));
                if (position != null)
                {
                    var gl = new GeoLocation {Latitude = position.Latitude, Longitude = position.Longitude};

                    StoreLastKnownLocation(gl);

                    completionHandler?.Invoke(gl);
                }
            }
            catch (TaskCanceledException)
            {
                completionHandler?.Invoke(GeoLocation.Empty);
            }
            catch (GeolocationException)
            {
                completionHandler?.Invoke(GeoLocation.Empty);
            }
        }

        public GeoLocation GetStoredLastKnownLocation()
        {
            // The database is read only while the cache is null. Once a location is found, later
            // calls skip storage; if none is stored, every call reads again and returns Empty.
            if (_lastKnownLocation == null)
            {
                var localStorage = _db.LocalStorage.GetOrNull(0) ?? new Data.Entities.LocalStorage();
                _lastKnownLocation = localStorage.LastKnownLocation;
            }
            return _lastKnownLocation ?? GeoLocation.Empty;
        }

        public void StoreLastKnownLocation(GeoLocation location)
        {
            // Loads or creates record 0, replaces only its location and saves it, then updates the
            // cache so the getter returns the new value without a read.
            var localStorage = _db.LocalStorage.GetOrNull(0) ?? new Data.Entities.LocalStorage();
            localStorage.LastKnownLocation = location;
            _db.LocalStorage.Save(localStorage);
            _lastKnownLocation = location;
        }
    }
}
