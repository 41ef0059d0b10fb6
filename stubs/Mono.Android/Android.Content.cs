// Stand-in for Mono.Android's Android.Content (Context, Intent, SharedPreferences, receivers), Android.Content.PM and
// Android.Content.Res types. What a context starts or sends goes to the stand-in device (AndroidDevice.Device).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Android.App;
using Android.Content.PM;
using Android.Content.Res;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.OS;
using AndroidDevice;

namespace Android.Content
{
    public abstract class Context : Java.Lang.Object
    {
        public const string ConnectivityService = "connectivity";
        public const string InputMethodService = "input_method";
        public const string JobSchedulerService = "jobscheduler";
        public const string LayoutInflaterService = "layout_inflater";
        public const string LocationService = "location";
        public const string NotificationService = "notification";
        public const string WindowService = "window";

        static readonly Dictionary<string, SharedPreferences> preferences = new Dictionary<string, SharedPreferences>();

        protected Context()
        {
        }

        protected Context(IntPtr handle, Android.Runtime.JniHandleOwnership transfer)
        {
        }

        public virtual Resources Resources => Resources.System;
        public virtual AssetManager Assets => Resources.Assets;
        public virtual Context ApplicationContext => Application.Context;
        public virtual string PackageName => Device.Current?.PackageName ?? "android.stand.in";
        public virtual PackageManager PackageManager => new PackageManager();
        public virtual ContentResolver ContentResolver => new ContentResolver();

        public string GetString(int resId) => Resources.GetString(resId);
        public string GetString(int resId, params Java.Lang.Object[] formatArgs) => string.Format(Resources.GetString(resId), formatArgs);

        // Each drawable resource gives a blank drawable.
        public Drawable GetDrawable(int id) => Resources.GetDrawable(id);

        // Preferences live in a file a name under the device's data folder; with no device, for the process.
        public virtual ISharedPreferences GetSharedPreferences(string name, FileCreationMode mode)
        {
            var file = Device.Current == null ? null : System.IO.Path.Combine(Device.Current.DataDirectory, "shared_prefs", name + ".json");
            lock (preferences)
            {
                if (!preferences.TryGetValue(file ?? name, out var prefs))
                {
                    preferences[file ?? name] = prefs = new SharedPreferences(file);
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

        // The stand-in device grants every permission.
        public virtual Permission CheckSelfPermission(string permission) => Permission.Granted;

        public virtual Java.Lang.Object GetSystemService(string name) => Device.System.GetService(name, this);

        public virtual void StartActivity(Intent intent) => Device.System.StartActivity(this, intent, -1, null);
        public void StartActivity(Type type) => StartActivity(new Intent(this, type));
        public virtual void SendBroadcast(Intent intent) => Device.System.SendBroadcast(this, intent);
        public virtual ComponentName StartService(Intent intent) => Device.System.StartService(this, intent);
        public virtual bool StopService(Intent intent) => Device.System.StopService(intent);
    }

    public class ContextWrapper : Context
    {
        Context baseContext;

        public ContextWrapper()
        {
        }

        public ContextWrapper(Context baseContext)
        {
            this.baseContext = baseContext;
        }

        protected ContextWrapper(IntPtr handle, Android.Runtime.JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public Context BaseContext => baseContext ?? this;
    }

    public enum FileCreationMode
    {
        Private = 0
    }

    public class ComponentName : Java.Lang.Object
    {
        public ComponentName(Context context, Type type) : this(context, type.FullName)
        {
        }

        public ComponentName(Context context, Java.Lang.Class type) : this(context, type.Name)
        {
        }

        public ComponentName(Context context, string className) : this(context?.PackageName, className)
        {
        }

        public ComponentName(string package, string className)
        {
            PackageName = package;
            ClassName = className;
        }

        public string PackageName { get; }
        public string ClassName { get; }
    }

    [Flags]
    public enum ActivityFlags
    {
        NoHistory = 0x40000000,
        SingleTop = 0x20000000,
        NewTask = 0x10000000,
        ClearTop = 0x04000000,
        BroughtToFront = 0x00400000,
        ClearTask = 0x00008000
    }

    // The data a drag carries (View.StartDrag); the app's drags carry none.
    public class ClipData : Java.Lang.Object
    {
    }

    public class Intent : Java.Lang.Object, IParcelable
    {
        public const string ActionDial = "android.intent.action.DIAL";
        public const string ActionMain = "android.intent.action.MAIN";
        public const string ActionSend = "android.intent.action.SEND";
        public const string ActionView = "android.intent.action.VIEW";
        public const string CategoryBrowsable = "android.intent.category.BROWSABLE";
        public const string CategoryDefault = "android.intent.category.DEFAULT";
        public const string CategoryLauncher = "android.intent.category.LAUNCHER";
        public const string ExtraEmail = "android.intent.extra.EMAIL";
        public const string ExtraSubject = "android.intent.extra.SUBJECT";

        readonly List<string> categories = new List<string>();
        Bundle extras;

        public Intent()
        {
        }

        public Intent(Context packageContext, Type type)
        {
            Component = new ComponentName(packageContext, type);
        }

        public Intent(Context packageContext, Java.Lang.Class type) : this(packageContext, type.Type)
        {
        }

        public Intent(string action)
        {
            Action = action;
        }

        public Intent(string action, Android.Net.Uri uri)
        {
            Action = action;
            Data = uri;
        }

        public Intent(Intent other)
        {
            Action = other.Action;
            Data = other.Data;
            Type = other.Type;
            Flags = other.Flags;
            Component = other.Component;
            categories.AddRange(other.categories);
            extras = other.extras == null ? null : new Bundle(other.extras);
        }

        public string Action { get; set; }
        public Android.Net.Uri Data { get; set; }
        public string Type { get; set; }
        public ActivityFlags Flags { get; set; }
        public ComponentName Component { get; set; }
        public ICollection<string> Categories => categories;
        public Bundle Extras => extras == null ? null : new Bundle(extras);

        Bundle Put()
        {
            return extras ??= new Bundle();
        }

        public Intent SetAction(string action)
        {
            Action = action;
            return this;
        }

        public Intent SetData(Android.Net.Uri data)
        {
            Data = data;
            return this;
        }

        public Intent SetType(string type)
        {
            Type = type;
            return this;
        }

        public Intent SetFlags(ActivityFlags flags)
        {
            Flags = flags;
            return this;
        }

        public Intent AddFlags(ActivityFlags flags)
        {
            Flags |= flags;
            return this;
        }

        public Intent AddCategory(string category)
        {
            categories.Add(category);
            return this;
        }

        public Intent SetComponent(ComponentName component)
        {
            Component = component;
            return this;
        }

        public Intent PutExtra(string name, string value) { Put().PutString(name, value); return this; }
        public Intent PutExtra(string name, int value) { Put().PutInt(name, value); return this; }
        public Intent PutExtra(string name, long value) { Put().PutLong(name, value); return this; }
        public Intent PutExtra(string name, bool value) { Put().PutBoolean(name, value); return this; }
        public Intent PutExtra(string name, double value) { Put().PutDouble(name, value); return this; }
        public Intent PutExtra(string name, float value) { Put().PutFloat(name, value); return this; }
        public Intent PutExtra(string name, string[] value) { Put().PutStringArray(name, value); return this; }
        public Intent PutExtra(string name, int[] value) { Put().PutIntArray(name, value); return this; }
        public Intent PutExtra(string name, Bundle value) { Put().PutBundle(name, value); return this; }
        public Intent PutExtra(string name, IParcelable value) { Put().PutParcelable(name, value); return this; }
        public Intent PutExtra(string name, Java.IO.ISerializable value) { Put().PutSerializable(name, value); return this; }

        public string GetStringExtra(string name) => extras?.GetString(name);
        public int GetIntExtra(string name, int defaultValue) => extras == null ? defaultValue : extras.GetInt(name, defaultValue);
        public bool GetBooleanExtra(string name, bool defaultValue) => extras == null ? defaultValue : extras.GetBoolean(name, defaultValue);
        public Java.Lang.Object GetParcelableExtra(string name) => extras?.GetParcelable(name);

        // The activity that would take the intent: the app's own, or (the stand-in records intents to other apps) another app.
        public ComponentName ResolveActivity(Android.Content.PM.PackageManager pm) =>
            Device.Current?.Package?.Resolve(this) is Type type ? new ComponentName(Device.Current.PackageName, type.FullName)
            : Component == null ? new ComponentName("android", "AndroidDevice.OutgoingIntents") : null;

        public override string ToString() =>
            "Intent { " + string.Join(" ", new[] {
                Action == null ? null : "act=" + Action,
                Data == null ? null : "dat=" + Data,
                Type == null ? null : "typ=" + Type,
                Component == null ? null : "cmp=" + Component.ClassName,
                extras == null ? null : "extras={" + string.Join(", ", extras.KeySet().Select(k => k + "=" + FormatExtra(extras.Get(k)))) + "}"
            }.Where(s => s != null)) + " }";

        static string FormatExtra(Java.Lang.Object value) => value is Java.Lang.String || value is Java.Lang.Integer || value is Java.Lang.Boolean ? value.ToString() : value?.GetType().Name;
    }

    [AttributeUsage(AttributeTargets.Class)]
    public sealed class BroadcastReceiverAttribute : Attribute
    {
        public string Label { get; set; }
        public bool Enabled { get; set; }
        public bool Exported { get; set; }
        public string Name { get; set; }
        public string Permission { get; set; }
    }

    // Loads a query of a content provider (here the contacts): LoadInBackground returns the cursor.
    public class CursorLoader : Java.Lang.Object
    {
        readonly Context context;
        readonly (Android.Net.Uri uri, string[] projection, string selection, string[] selectionArgs, string sortOrder) query;

        public CursorLoader(Context context, Android.Net.Uri uri, string[] projection, string selection, string[] selectionArgs, string sortOrder)
        {
            this.context = context;
            query = (uri, projection, selection, selectionArgs, sortOrder);
        }

        public Java.Lang.Object LoadInBackground() => (Java.Lang.Object)context.ContentResolver.Query(query.uri, query.projection, query.selection, query.selectionArgs, query.sortOrder);
    }

    public abstract class BroadcastReceiver : Java.Lang.Object
    {
        protected BroadcastReceiver()
        {
        }

        protected BroadcastReceiver(IntPtr handle, Android.Runtime.JniHandleOwnership transfer)
        {
        }

        public abstract void OnReceive(Context context, Intent intent);
    }

    public interface IDialogInterface : Android.Runtime.IJavaObject
    {
        void Cancel();
        void Dismiss();
    }

    public interface IDialogInterfaceOnDismissListener : Android.Runtime.IJavaObject
    {
        void OnDismiss(IDialogInterface dialog);
    }

    public interface IDialogInterfaceOnCancelListener : Android.Runtime.IJavaObject
    {
        void OnCancel(IDialogInterface dialog);
    }

    public class DialogClickEventArgs : EventArgs
    {
        public DialogClickEventArgs(int which)
        {
            Which = which;
        }

        public int Which { get; }
    }

    public interface ISharedPreferences
    {
        IDictionary<string, object> All { get; }
        bool Contains(string key);
        string GetString(string key, string defValue);
        int GetInt(string key, int defValue);
        long GetLong(string key, long defValue);
        bool GetBoolean(string key, bool defValue);
        float GetFloat(string key, float defValue);
        ISharedPreferencesEditor Edit();
    }

    public interface ISharedPreferencesEditor
    {
        ISharedPreferencesEditor PutString(string key, string value);
        ISharedPreferencesEditor PutInt(string key, int value);
        ISharedPreferencesEditor PutLong(string key, long value);
        ISharedPreferencesEditor PutBoolean(string key, bool value);
        ISharedPreferencesEditor PutFloat(string key, float value);
        ISharedPreferencesEditor Remove(string key);
        ISharedPreferencesEditor Clear();
        bool Commit();
        void Apply();
    }

    // One preferences file: values kept as JSON in the file, or for the process when there is no file.
    class SharedPreferences : ISharedPreferences
    {
        readonly string file;
        readonly Dictionary<string, object> values = new Dictionary<string, object>();

        public SharedPreferences(string file)
        {
            this.file = file;
            if (file != null && File.Exists(file))
            {
                foreach (var pair in System.Text.Json.JsonDocument.Parse(File.ReadAllText(file)).RootElement.EnumerateObject())
                {
                    values[pair.Name] = pair.Value.ValueKind switch
                    {
                        System.Text.Json.JsonValueKind.String => pair.Value.GetString(),
                        System.Text.Json.JsonValueKind.True => true,
                        System.Text.Json.JsonValueKind.False => false,
                        _ => pair.Value.TryGetInt32(out var i) ? i : pair.Value.TryGetInt64(out var l) ? (object)l : (float)pair.Value.GetDouble()
                    };
                }
            }
        }

        public IDictionary<string, object> All
        {
            get { lock (values) return new Dictionary<string, object>(values); }
        }

        public bool Contains(string key)
        {
            lock (values) return values.ContainsKey(key);
        }

        T Read<T>(string key, T defValue)
        {
            lock (values)
            {
                if (!values.TryGetValue(key, out var value))
                {
                    return defValue;
                }
                return value is T typed ? typed : (T)Convert.ChangeType(value, typeof(T));
            }
        }

        public string GetString(string key, string defValue) => Read(key, defValue);
        public int GetInt(string key, int defValue) => Read(key, defValue);
        public long GetLong(string key, long defValue) => Read(key, defValue);
        public bool GetBoolean(string key, bool defValue) => Read(key, defValue);
        public float GetFloat(string key, float defValue) => Read(key, defValue);

        public ISharedPreferencesEditor Edit() => new Editor(this);

        class Editor : ISharedPreferencesEditor
        {
            readonly SharedPreferences owner;
            readonly Dictionary<string, object> puts = new Dictionary<string, object>();
            readonly HashSet<string> removes = new HashSet<string>();
            bool clear;

            public Editor(SharedPreferences owner)
            {
                this.owner = owner;
            }

            ISharedPreferencesEditor Put(string key, object value)
            {
                puts[key] = value;
                return this;
            }

            public ISharedPreferencesEditor PutString(string key, string value) => Put(key, value);
            public ISharedPreferencesEditor PutInt(string key, int value) => Put(key, value);
            public ISharedPreferencesEditor PutLong(string key, long value) => Put(key, value);
            public ISharedPreferencesEditor PutBoolean(string key, bool value) => Put(key, value);
            public ISharedPreferencesEditor PutFloat(string key, float value) => Put(key, value);

            public ISharedPreferencesEditor Remove(string key)
            {
                removes.Add(key);
                return this;
            }

            public ISharedPreferencesEditor Clear()
            {
                clear = true;
                return this;
            }

            public bool Commit()
            {
                lock (owner.values)
                {
                    if (clear)
                    {
                        owner.values.Clear();
                    }
                    foreach (var key in removes)
                    {
                        owner.values.Remove(key);
                    }
                    foreach (var put in puts)
                    {
                        if (put.Value == null)
                        {
                            owner.values.Remove(put.Key);
                        }
                        else
                        {
                            owner.values[put.Key] = put.Value;
                        }
                    }
                    if (owner.file != null)
                    {
                        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(owner.file));
                        File.WriteAllText(owner.file, System.Text.Json.JsonSerializer.Serialize(owner.values));
                    }
                }
                return true;
            }

            public void Apply() => Commit();
        }
    }

    // The device's content providers: the contacts the person at the screen added.
    public class ContentResolver : Java.Lang.Object
    {
        public Android.Database.ICursor Query(Android.Net.Uri uri, string[] projection, string selection, string[] selectionArgs, string sortOrder) =>
            Device.System.Query(uri, projection, selection, selectionArgs);
    }
}

namespace Android.Content.PM
{
    public enum Permission
    {
        Denied = -1,
        Granted = 0
    }

    public enum ScreenOrientation
    {
        Unspecified = -1,
        Landscape = 0,
        Portrait = 1,
        User = 2,
        Sensor = 4
    }

    public enum LaunchMode
    {
        Multiple = 0,
        SingleTop = 1
    }

    public class PackageManager : Java.Lang.Object
    {
    }
}

namespace Android.Content.Res
{
    [Flags]
    public enum ScreenLayout
    {
        SizeMask = 0x0f,
        SizeSmall = 0x01,
        SizeNormal = 0x02,
        SizeLarge = 0x03,
        SizeXlarge = 0x04
    }

    public enum Orientation
    {
        Portrait = 1,
        Landscape = 2
    }

    public class Configuration : Java.Lang.Object
    {
        // A phone: a normal-size screen in portrait, with this machine's locale.
        public ScreenLayout ScreenLayout { get; set; } = ScreenLayout.SizeNormal;
        public Orientation Orientation { get; set; } = Orientation.Portrait;
        public Java.Util.Locale Locale { get; set; } = Java.Util.Locale.Default;
    }

    // The app's assets: files embedded in the app assembly under "assets/"; none are needed to run.
    public class AssetManager : Java.Lang.Object
    {
        public Stream Open(string fileName) => Device.Current?.OpenAsset(fileName) ?? throw new Java.IO.FileNotFoundException(fileName);
        public string[] List(string path) => new string[0];
    }

    public class Resources : Java.Lang.Object
    {
        static Resources system;

        // The app's resources: the values and layouts of the app assembly that the device runs.
        public static Resources System => system ??= new Resources();

        public Android.Util.DisplayMetrics DisplayMetrics { get; } = new Android.Util.DisplayMetrics();
        public Configuration Configuration { get; } = new Configuration();
        public AssetManager Assets { get; } = new AssetManager();

        public string GetString(int id) => Device.Current?.Package.GetValue("string", id) ?? throw new NotFoundException("String resource ID #0x" + id.ToString("x"));
        public Drawable GetDrawable(int id) => new Drawable();
        public Drawable GetDrawable(int id, Theme theme) => new Drawable();
        public Color GetColor(int id) => new Color(Device.Current?.Package.GetColor(id) ?? 0);
        public Color GetColor(int id, Theme theme) => GetColor(id);

        // Dimensions are written in dp and the screen has 1 pixel a dp.
        public float GetDimension(int id) => Device.Current?.Package.GetDimension(id) ?? 0;
        public int GetDimensionPixelSize(int id) => (int)Math.Round(GetDimension(id) * DisplayMetrics.Density);

        public class Theme : Java.Lang.Object
        {
        }

        public class NotFoundException : Java.Lang.Exception
        {
            public NotFoundException(string message) : base(message)
            {
            }
        }
    }
}

namespace Java.IO
{
    public class FileNotFoundException : Java.Lang.Exception
    {
        public FileNotFoundException(string message) : base(message)
        {
        }
    }
}
