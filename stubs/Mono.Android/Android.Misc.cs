// Stand-in for Mono.Android's Android.Net, Android.Database, Android.Locations, Android.Provider and Android.Media types:
// URIs, the network (always up: the stand-in's requests really go out), the contacts the person added, and locations.
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Runtime;

namespace Android.Net
{
    public class Uri : Java.Lang.Object, Android.OS.IParcelable
    {
        readonly string text;

        Uri(string text)
        {
            this.text = text;
        }

        public static Uri Parse(string uriString) => new Uri(uriString);
        public static string Encode(string s) => global::System.Uri.EscapeDataString(s ?? "");

        global::System.Uri Parsed => global::System.Uri.TryCreate(text, UriKind.Absolute, out var uri) ? uri : null;

        public string Scheme => text.Contains(':') ? text.Substring(0, text.IndexOf(':')) : null;
        public string Host => Parsed?.Host;
        public string Path => Parsed?.AbsolutePath;
        public IList<string> PathSegments => (Path ?? "").Split('/', StringSplitOptions.RemoveEmptyEntries);
        public override string ToString() => text;
    }

    public class ConnectivityManager : Java.Lang.Object
    {
        internal ConnectivityManager()
        {
        }

        public NetworkInfo ActiveNetworkInfo { get; } = new NetworkInfo();
    }

    public class NetworkInfo : Java.Lang.Object
    {
        public bool IsConnected => true;
        public bool IsAvailable => true;
    }
}

namespace Android.Database
{
    public class DataSetObserver : Java.Lang.Object
    {
        readonly Action changed;

        public DataSetObserver()
        {
        }

        internal DataSetObserver(Action changed)
        {
            this.changed = changed;
        }

        public virtual void OnChanged() => changed?.Invoke();
    }

    public interface ICursor : IJavaObject
    {
        int Count { get; }
        bool MoveToFirst();
        bool MoveToNext();
        int GetColumnIndex(string columnName);
        int GetColumnIndexOrThrow(string columnName);
        string GetString(int columnIndex);
        int GetInt(int columnIndex);
        long GetLong(int columnIndex);
        void Close();
    }

    // The device's contacts as the contacts provider's data table returns them: for each contact a name row (data1 the
    // display name, data2 the given name, data3 the family name), an e-mail row and a phone row (data1), in the projection's columns.
    internal sealed class ContactsCursor : Java.Lang.Object, ICursor
    {
        static readonly string[] all = { "_id", "mimetype", "contact_id", "data1", "data2", "data3", "data4", "data5", "is_primary" };
        readonly List<string[]> rows = new List<string[]>();
        readonly string[] columns;
        int position = -1;

        public ContactsCursor(IEnumerable<(string name, string email, string phone)> contacts, string[] projection)
        {
            columns = projection ?? all;
            var id = 0;
            foreach (var (contact, index) in contacts.Select((c, i) => (c, i + 1)))
            {
                var space = (contact.name ?? "").IndexOf(' ');
                Add(++id, index, "vnd.android.cursor.item/name", contact.name, space < 0 ? contact.name : contact.name.Substring(0, space), space < 0 ? null : contact.name.Substring(space + 1));
                if (contact.email != null)
                {
                    Add(++id, index, "vnd.android.cursor.item/email_v2", contact.email, null, null);
                }
                if (contact.phone != null)
                {
                    Add(++id, index, "vnd.android.cursor.item/phone_v2", contact.phone, null, null);
                }
            }
        }

        void Add(int id, int contactId, string mimetype, string data1, string data2, string data3)
        {
            var row = new[] { id.ToString(), mimetype, contactId.ToString(), data1, data2, data3, null, null, "1" };
            rows.Add(columns.Select(c => Array.IndexOf(all, c) is int i && i >= 0 ? row[i] : null).ToArray());
        }

        public int Count => rows.Count;
        public bool MoveToFirst() => (position = 0) < rows.Count;
        public bool MoveToNext() => ++position < rows.Count;
        public int GetColumnIndex(string columnName) => Array.IndexOf(columns, columnName);
        public int GetColumnIndexOrThrow(string columnName) => GetColumnIndex(columnName) is int i && i >= 0 ? i : throw new Java.Lang.IllegalArgumentException("column '" + columnName + "' does not exist");
        public string GetString(int columnIndex) => columnIndex < 0 ? null : rows[position][columnIndex];
        public int GetInt(int columnIndex) => int.TryParse(GetString(columnIndex), out var value) ? value : 0;
        public long GetLong(int columnIndex) => long.TryParse(GetString(columnIndex), out var value) ? value : 0;
        public void Close()
        {
        }
    }
}

namespace Android.Provider
{
    public static class ContactsContract
    {
        public static class Contacts
        {
            public static Android.Net.Uri ContentUri { get; } = Android.Net.Uri.Parse("content://com.android.contacts/contacts");
        }

        // The data table: one row for each piece of a contact (its name, an e-mail, a phone), told apart by mimetype.
        public static class Data
        {
            public static Android.Net.Uri ContentUri { get; } = Android.Net.Uri.Parse("content://com.android.contacts/data");

            public static class InterfaceConsts
            {
                public const string Mimetype = "mimetype";
                public const string ContactId = "contact_id";
                public const string Data1 = "data1";
                public const string Data2 = "data2";
                public const string Data3 = "data3";
                public const string Data4 = "data4";
                public const string Data5 = "data5";
                public const string IsPrimary = "is_primary";
            }
        }
    }
}

namespace Android.Locations
{
    // A fix of the device's position (the person sets it with "location LAT LON").
    // A location provider's state, as a location listener hears it.
    public enum Availability
    {
        Available = 2
    }

    public class Location : Java.Lang.Object
    {
        public Location(string provider)
        {
            Provider = provider;
        }

        public string Provider { get; }
        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }

    public class Address : Java.Lang.Object
    {
        public Address(Java.Util.Locale locale)
        {
            Locale = locale;
        }

        public Java.Util.Locale Locale { get; }
        public double Latitude { get; set; }
        public double Longitude { get; set; }
    }

    // The phone's geocoder is a network service this machine hasn't: the person at the text screen looks the place up
    // ("geocode LAT LON", or cancel when it is not found).
    public sealed class Geocoder : Java.Lang.Object
    {
        readonly Java.Util.Locale locale;

        public Geocoder(Android.Content.Context context, Java.Util.Locale locale)
        {
            this.locale = locale;
        }

        public async System.Threading.Tasks.Task<IList<Address>> GetFromLocationNameAsync(string locationName, int maxResults)
        {
            var answer = await AndroidDevice.Device.System.Request("geocode", "Where is " + locationName + "? (LAT LON)");
            var parts = (answer ?? "").Split(' ', StringSplitOptions.RemoveEmptyEntries);
            var culture = System.Globalization.CultureInfo.InvariantCulture;
            if (maxResults < 1 || parts.Length != 2 || !double.TryParse(parts[0], System.Globalization.NumberStyles.Float, culture, out var latitude)
                || !double.TryParse(parts[1], System.Globalization.NumberStyles.Float, culture, out var longitude))
            {
                return new List<Address>();
            }
            return new List<Address> { new Address(locale) { Latitude = latitude, Longitude = longitude } };
        }
    }

    public class LocationManager : Java.Lang.Object
    {
        internal LocationManager()
        {
        }

        public Location GetLastKnownLocation(string provider) => AndroidDevice.Device.Current?.Location is (double lat, double lon)
            ? new Location(provider) { Latitude = lat, Longitude = lon }
            : null;
    }
}

namespace Android.Media
{
    public enum RingtoneType
    {
        Notification = 2
    }

    public static class RingtoneManager
    {
        public static Android.Net.Uri GetDefaultUri(RingtoneType type) => Android.Net.Uri.Parse("content://settings/system/notification_sound");
    }
}
