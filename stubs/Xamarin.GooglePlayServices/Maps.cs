// Stand-in for Google Maps' Android API as Xamarin binds it (Xamarin.GooglePlayServices.Maps: Android.Gms.Maps and
// Android.Gms.Maps.Model). There are no tiles and nothing is drawn: a map keeps its markers, camera and padding, calls back
// on the UI thread, reports the device's location when its my-location layer is on, and lets the person tap its markers.
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Gms.Common;
using Android.Gms.Maps.Model;
using Android.Graphics;
using Android.Locations;
using Android.OS;
using Android.Runtime;
using Android.Util;
using Android.Views;
using Android.Widget;

namespace Android.Gms.Maps
{
    public interface IOnMapReadyCallback : IJavaObject
    {
        void OnMapReady(GoogleMap googleMap);
    }

    public sealed class GoogleMap : Java.Lang.Object
    {
        public const int MapTypeNormal = 1;
        public const int MapTypeTerrain = 3;
        const float MaxZoom = 21;

        readonly View view;
        readonly List<Marker> markers = new List<Marker>();
        int markerCount;
        bool myLocationEnabled;
        IOnMyLocationChangeListener myLocationListener;
        EventHandler<MyLocationChangeEventArgs> myLocationChange;
        (int left, int top, int right, int bottom) padding;

        internal GoogleMap(View view, GoogleMapOptions options)
        {
            this.view = view;
            MapType = options?.MapType ?? MapTypeNormal;
        }

        public int MapType { get; set; }
        public CameraPosition CameraPosition { get; internal set; } = new CameraPosition(new LatLng(0, 0), 0);

        // The markers on the map, in the order they were added (the device shows them and lets the person tap them).
        public IReadOnlyList<Marker> Markers => markers.ToList();

        public bool MyLocationEnabled
        {
            get => myLocationEnabled;
            set
            {
                myLocationEnabled = value;
                ReportMyLocation();
            }
        }

        public event EventHandler<MarkerClickEventArgs> MarkerClick;

        public event EventHandler<MyLocationChangeEventArgs> MyLocationChange
        {
            add
            {
                myLocationChange += value;
                ReportMyLocation();
            }
            remove => myLocationChange -= value;
        }

        public void SetOnMyLocationChangeListener(IOnMyLocationChangeListener listener)
        {
            myLocationListener = listener;
            ReportMyLocation();
        }

        // The my-location layer reports where the device is, if it knows (the person sets it), once it is on and listened to.
        void ReportMyLocation() => new Handler(Looper.MainLooper).Post(() =>
        {
            if (myLocationEnabled && AndroidDevice.Device.Current?.Location is (double latitude, double longitude))
            {
                var location = new Location("fused") { Latitude = latitude, Longitude = longitude };
                myLocationListener?.OnMyLocationChange(location);
                myLocationChange?.Invoke(this, new MyLocationChangeEventArgs(location));
            }
        });

        public void SetPadding(int left, int top, int right, int bottom) => padding = (left, top, right, bottom);

        public Marker AddMarker(MarkerOptions options)
        {
            var marker = new Marker(this, "m" + markerCount++, options);
            markers.Add(marker);
            return marker;
        }

        internal void Remove(Marker marker) => markers.Remove(marker);

        internal void InfoWindowShown(Marker shown)
        {
            foreach (var marker in markers.Where(m => m != shown))
            {
                marker.IsInfoWindowShown = false;
            }
        }

        public void MoveCamera(CameraUpdate update) => CameraPosition = update.Apply(this);

        // The animation ends at once: there is nothing to draw in between.
        public void AnimateCamera(CameraUpdate update) => MoveCamera(update);

        // The map's size on the stand-in's screen: the views are not measured, so a map fills the display, less its padding.
        internal (int width, int height) VisibleSize()
        {
            var display = ((IWindowManager)view.Context.GetSystemService(Context.WindowService)).DefaultDisplay;
            return (display.Width - padding.left - padding.right, display.Height - padding.top - padding.bottom);
        }

        internal static float FitZoom(LatLngBounds bounds, int width, int height)
        {
            // Web Mercator: the whole world is 256 pixels wide at zoom 0 and doubles with each zoom level.
            static double Y(double latitude) => Math.Log(Math.Tan(Math.PI / 4 + latitude * Math.PI / 360));
            var lngFraction = (bounds.Northeast.Longitude - bounds.Southwest.Longitude) / 360;
            var latFraction = (Y(bounds.Northeast.Latitude) - Y(bounds.Southwest.Latitude)) / (2 * Math.PI);
            var zoom = Math.Min(
                lngFraction > 0 ? Math.Log2(width / 256.0 / lngFraction) : MaxZoom,
                latFraction > 0 ? Math.Log2(height / 256.0 / latFraction) : MaxZoom);
            return (float)Math.Clamp(zoom, 0, MaxZoom);
        }

        // The person taps a marker: the app's MarkerClick handlers run; unless they consume the tap (Xamarin's default),
        // the map does what Google's map does: it shows the marker's info window and moves the camera to the marker.
        public void TapMarker(Marker marker)
        {
            if (!markers.Contains(marker) || !marker.Visible)
            {
                throw new ArgumentException("The marker is not shown on this map");
            }
            var handlers = MarkerClick;
            var args = new MarkerClickEventArgs(true, marker);
            handlers?.Invoke(this, args);
            if (handlers == null || !args.Handled)
            {
                marker.ShowInfoWindow();
                CameraPosition = new CameraPosition(marker.Position, CameraPosition.Zoom);
            }
        }

        public interface IOnMyLocationChangeListener : IJavaObject
        {
            void OnMyLocationChange(Location location);
        }

        public class MarkerClickEventArgs : EventArgs
        {
            public MarkerClickEventArgs(bool handled, Marker marker)
            {
                Handled = handled;
                Marker = marker;
            }

            public bool Handled { get; set; }
            public Marker Marker { get; }
        }

        public class MyLocationChangeEventArgs : EventArgs
        {
            public MyLocationChangeEventArgs(Location location)
            {
                Location = location;
            }

            public Location Location { get; }
        }
    }

    public sealed class GoogleMapOptions : Java.Lang.Object, IParcelable
    {
        public int MapType { get; private set; } = GoogleMap.MapTypeNormal;
        public bool ZoomControlsEnabled { get; private set; } = true;
        public bool CompassEnabled { get; private set; } = true;

        public GoogleMapOptions InvokeMapType(int mapType)
        {
            MapType = mapType;
            return this;
        }

        public GoogleMapOptions InvokeZoomControlsEnabled(bool enabled)
        {
            ZoomControlsEnabled = enabled;
            return this;
        }

        public GoogleMapOptions InvokeCompassEnabled(bool enabled)
        {
            CompassEnabled = enabled;
            return this;
        }
    }

    public static class MapsInitializer
    {
        // The maps stand-in needs no setup.
        public static int Initialize(Context context) => ConnectionResult.Success;
    }

    // A view that holds a map. The activity or fragment that holds it forwards its lifecycle calls, as on Android.
    public class MapView : FrameLayout
    {
        const string CameraKey = "com.google.android.gms.maps.camera";

        public MapView(Context context) : this(context, (GoogleMapOptions)null)
        {
        }

        public MapView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Map = new GoogleMap(this, null);
        }

        public MapView(Context context, GoogleMapOptions options) : base(context)
        {
            Map = new GoogleMap(this, options);
        }

        // The map this view shows (the device reaches the markers through it).
        public GoogleMap Map { get; }

        public void GetMapAsync(IOnMapReadyCallback callback) => new Handler(Looper.MainLooper).Post(() => callback.OnMapReady(Map));

        public void OnCreate(Bundle savedInstanceState)
        {
            if (savedInstanceState?.GetParcelable(CameraKey) is CameraPosition camera)
            {
                Map.CameraPosition = camera;
            }
        }

        public void OnSaveInstanceState(Bundle outState) => outState.PutParcelable(CameraKey, Map.CameraPosition);

        // Nothing is drawn, fetched or cached: resuming, memory pressure and destruction leave the map as it is.
        public void OnResume()
        {
        }

        public void OnLowMemory()
        {
        }

        public void OnDestroy()
        {
        }
    }

    // A framework fragment whose view is a MapView made with the options it was created with.
    public class MapFragment : global::Android.App.Fragment
    {
        const string OptionsKey = "MapOptions";
        readonly List<IOnMapReadyCallback> waiting = new List<IOnMapReadyCallback>();
        MapView mapView;

        public static MapFragment NewInstance(GoogleMapOptions options)
        {
            var arguments = new Bundle();
            arguments.PutParcelable(OptionsKey, options);
            return new MapFragment { Arguments = arguments };
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            mapView = new MapView(Activity, Arguments?.GetParcelable(OptionsKey) as GoogleMapOptions);
            mapView.OnCreate(savedInstanceState);
            foreach (var callback in waiting)
            {
                mapView.GetMapAsync(callback);
            }
            waiting.Clear();
            return mapView;
        }

        public override void OnSaveInstanceState(Bundle outState) => mapView?.OnSaveInstanceState(outState);

        // The map is ready once the fragment has its view.
        public void GetMapAsync(IOnMapReadyCallback callback)
        {
            if (mapView == null)
            {
                waiting.Add(callback);
            }
            else
            {
                mapView.GetMapAsync(callback);
            }
        }
    }

    public sealed class CameraUpdate : Java.Lang.Object
    {
        readonly Func<GoogleMap, CameraPosition> apply;

        internal CameraUpdate(Func<GoogleMap, CameraPosition> apply)
        {
            this.apply = apply;
        }

        internal CameraPosition Apply(GoogleMap map) => apply(map);
    }

    public static class CameraUpdateFactory
    {
        public static CameraUpdate NewLatLngZoom(LatLng latLng, float zoom) => new CameraUpdate(map => new CameraPosition(latLng, zoom));

        // The camera that shows the whole of the bounds, with padding pixels to spare on each side.
        public static CameraUpdate NewLatLngBounds(LatLngBounds bounds, int padding) => new CameraUpdate(map =>
        {
            var (width, height) = map.VisibleSize();
            return new CameraPosition(bounds.Center, GoogleMap.FitZoom(bounds, width - 2 * padding, height - 2 * padding));
        });
    }
}

namespace Android.Gms.Maps.Model
{
    public sealed class LatLng : Java.Lang.Object
    {
        public LatLng(double latitude, double longitude)
        {
            Latitude = latitude;
            Longitude = longitude;
        }

        public double Latitude { get; set; }
        public double Longitude { get; set; }

        public override string ToString() => FormattableString.Invariant($"lat/lng: ({Latitude},{Longitude})");
    }

    public sealed class LatLngBounds : Java.Lang.Object
    {
        public LatLngBounds(LatLng southwest, LatLng northeast)
        {
            Southwest = southwest;
            Northeast = northeast;
        }

        public LatLng Southwest { get; }
        public LatLng Northeast { get; }
        public LatLng Center => new LatLng((Southwest.Latitude + Northeast.Latitude) / 2, (Southwest.Longitude + Northeast.Longitude) / 2);

        public sealed class Builder : Java.Lang.Object
        {
            readonly List<LatLng> points = new List<LatLng>();

            public Builder Include(LatLng point)
            {
                points.Add(point);
                return this;
            }

            public LatLngBounds Build()
            {
                if (points.Count == 0)
                {
                    throw new Java.Lang.IllegalStateException("no included points");
                }
                return new LatLngBounds(
                    new LatLng(points.Min(p => p.Latitude), points.Min(p => p.Longitude)),
                    new LatLng(points.Max(p => p.Latitude), points.Max(p => p.Longitude)));
            }
        }
    }

    public sealed class CameraPosition : Java.Lang.Object, IParcelable
    {
        public CameraPosition(LatLng target, float zoom)
        {
            Target = target;
            Zoom = zoom;
        }

        public LatLng Target { get; }
        public float Zoom { get; }

        public override string ToString() => Target + FormattableString.Invariant($" zoom {Zoom:0.##}");
    }

    public sealed class BitmapDescriptor : Java.Lang.Object
    {
        internal BitmapDescriptor(Bitmap bitmap)
        {
            Bitmap = bitmap;
        }

        internal Bitmap Bitmap { get; }
    }

    public static class BitmapDescriptorFactory
    {
        public static BitmapDescriptor FromBitmap(Bitmap image) => new BitmapDescriptor(image);
    }

    public sealed class MarkerOptions : Java.Lang.Object
    {
        public LatLng Position { get; private set; }
        public string Title { get; private set; }
        public string Snippet { get; private set; }
        internal BitmapDescriptor Icon { get; private set; }

        public MarkerOptions SetPosition(LatLng position)
        {
            Position = position;
            return this;
        }

        public MarkerOptions SetTitle(string title)
        {
            Title = title;
            return this;
        }

        public MarkerOptions SetSnippet(string snippet)
        {
            Snippet = snippet;
            return this;
        }

        public MarkerOptions SetIcon(BitmapDescriptor icon)
        {
            Icon = icon;
            return this;
        }
    }

    public sealed class Marker : Java.Lang.Object
    {
        readonly GoogleMap map;
        bool visible = true;

        internal Marker(GoogleMap map, string id, MarkerOptions options)
        {
            this.map = map;
            Id = id;
            Position = options.Position;
            Title = options.Title;
            Snippet = options.Snippet;
            Icon = options.Icon;
        }

        public string Id { get; }
        public LatLng Position { get; set; }
        public string Title { get; }
        public string Snippet { get; }
        public bool IsInfoWindowShown { get; internal set; }
        internal BitmapDescriptor Icon { get; private set; }

        public bool Visible
        {
            get => visible;
            set
            {
                visible = value;
                IsInfoWindowShown &= value;
            }
        }

        public void SetIcon(BitmapDescriptor icon) => Icon = icon;

        // The info window shows the title and snippet; a marker without either has none. One is shown at a time.
        public void ShowInfoWindow()
        {
            if (visible && (Title != null || Snippet != null))
            {
                map.InfoWindowShown(this);
                IsInfoWindowShown = true;
            }
        }

        public void Remove()
        {
            IsInfoWindowShown = false;
            map.Remove(this);
        }

        public override string ToString() => Id + " " + (Title ?? Snippet ?? "") + " at " + Position + (visible ? "" : " (hidden)") + (IsInfoWindowShown ? " (info window shown)" : "");
    }
}
