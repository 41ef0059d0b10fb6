// Stand-in for Mono.Android's Android.Content (Context, SharedPreferences), Android.Content.PM, Android.Content.Res and Android.Util types.
using System.Collections.Generic;
using System.Linq;
using Android.Content.PM;
using Android.Content.Res;
using Android.Graphics.Drawables;

namespace Android.Content
{
    public abstract class Context : Java.Lang.Object
    {
        static readonly Dictionary<string, SharedPreferences> preferences = new Dictionary<string, SharedPreferences>();
        Resources resources;

        public virtual Resources Resources => resources ??= new Resources();

        // No resource files on the stand-in: each id gives a blank drawable.
        public Drawable GetDrawable(int id) => new Drawable();

        // Preferences live for the process, one store per name, shared by every context.
        public virtual ISharedPreferences GetSharedPreferences(string name, FileCreationMode mode)
        {
            lock (preferences)
            {
                if (!preferences.TryGetValue(name, out var prefs))
                {
                    preferences[name] = prefs = new SharedPreferences();
                }
                return prefs;
            }
        }

        public virtual Java.IO.File GetExternalFilesDir(string type)
        {
            var dir = new Java.IO.File(System.IO.Path.Combine(Android.OS.Environment.ExternalStorageDirectory.Path, "Android", "data", "files", type ?? ""));
            dir.Mkdirs();
            return dir;
        }

        // The stand-in device's user has granted every permission.
        public virtual Permission CheckSelfPermission(string permission) => Permission.Granted;
    }

    public enum FileCreationMode
    {
        Private = 0
    }

    public interface ISharedPreferences
    {
        IDictionary<string, object> All { get; }
        bool Contains(string key);
        string GetString(string key, string defValue);
        ISharedPreferencesEditor Edit();
    }

    public interface ISharedPreferencesEditor
    {
        ISharedPreferencesEditor PutString(string key, string value);
        ISharedPreferencesEditor Remove(string key);
        bool Commit();
    }

    class SharedPreferences : ISharedPreferences
    {
        readonly Dictionary<string, object> values = new Dictionary<string, object>();

        public IDictionary<string, object> All
        {
            get { lock (values) return new Dictionary<string, object>(values); }
        }

        public bool Contains(string key)
        {
            lock (values) return values.ContainsKey(key);
        }

        public string GetString(string key, string defValue)
        {
            lock (values) return values.TryGetValue(key, out var value) ? (string)value : defValue;
        }

        public ISharedPreferencesEditor Edit() => new Editor(this);

        class Editor : ISharedPreferencesEditor
        {
            readonly SharedPreferences owner;
            readonly Dictionary<string, string> puts = new Dictionary<string, string>();
            readonly HashSet<string> removes = new HashSet<string>();

            public Editor(SharedPreferences owner)
            {
                this.owner = owner;
            }

            public ISharedPreferencesEditor PutString(string key, string value)
            {
                puts[key] = value;
                return this;
            }

            public ISharedPreferencesEditor Remove(string key)
            {
                removes.Add(key);
                return this;
            }

            public bool Commit()
            {
                lock (owner.values)
                {
                    foreach (var key in removes)
                    {
                        owner.values.Remove(key);
                    }
                    foreach (var put in puts.Where(p => p.Value != null))
                    {
                        owner.values[put.Key] = put.Value;
                    }
                }
                return true;
            }
        }
    }
}

namespace Android.Content.PM
{
    public enum Permission
    {
        Denied = -1,
        Granted = 0
    }
}

namespace Android.Content.Res
{
    public class Resources : Java.Lang.Object
    {
        public Android.Util.DisplayMetrics DisplayMetrics { get; } = new Android.Util.DisplayMetrics();
    }
}

namespace Android.Util
{
    public class DisplayMetrics : Java.Lang.Object
    {
        // A medium-density (160 dpi) screen.
        public float Density { get; set; } = 1f;
    }
}
