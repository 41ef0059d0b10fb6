// Part of the Mono.Android stand-in: the Android system of the stand-in device. It installs an app assembly (its layouts,
// values and manifest attributes), runs the app's activities in one task on the UI thread, keeps dialogs, toasts,
// notifications, jobs, widgets and the intents that go to other apps, and plays the hardware through requests that the
// person at the text screen (stubs/AndroidDevice) or a test answers. Device is also the API that tests drive.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;
using Android.App;
using Android.App.Job;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;

namespace AndroidDevice
{
    public sealed partial class Device
    {
        static Device current;
        static readonly Device detached = new Device();
        readonly List<Activity> stack = new List<Activity>();
        readonly List<Dialog> dialogs = new List<Dialog>();
        readonly List<(string kind, string prompt, TaskCompletionSource<string> answer)> requests = new List<(string, string, TaskCompletionSource<string>)>();
        readonly List<string> news = new List<string>();
        readonly Dictionary<Type, Service> services = new Dictionary<Type, Service>();
        int serviceStarts;

        Device()
        {
        }

        // Installs the app assembly on a device whose files live in dataDirectory.
        public Device(Assembly app, string dataDirectory)
        {
            Package = new Package(app);
            DataDirectory = Path.GetFullPath(dataDirectory);
            Directory.CreateDirectory(Path.Combine(DataDirectory, "Documents"));
            // The app's files (Environment.GetFolderPath's personal folders) are the device's.
            global::System.Environment.SetEnvironmentVariable("HOME", DataDirectory);
            // The phone's locale: the app's threads run under it.
            CultureInfo.DefaultThreadCurrentCulture = CultureInfo.DefaultThreadCurrentUICulture = new CultureInfo("en-US");
            Looper.MainLooper.UncaughtException += e =>
            {
                Crashes.Add(e);
                news.Add("FATAL EXCEPTION: " + e);
            };
            current = this;
        }

        public static Device Current => current;
        internal Stream OpenAsset(string fileName) => Package?.OpenAsset(fileName);
        internal static Device System => current ?? detached;

        public Package Package { get; }
        public string DataDirectory { get; }
        public string PackageName => Package?.Name;
        public List<System.Exception> Crashes { get; } = new List<System.Exception>();
        public List<string> Toasts { get; } = new List<string>();
        public List<Intent> OutgoingIntents { get; } = new List<Intent>();
        public List<(string tag, int id, Notification notification)> Notifications { get; } = new List<(string, int, Notification)>();
        public Dictionary<string, NotificationChannel> Channels { get; } = new Dictionary<string, NotificationChannel>();
        public Dictionary<int, JobInfo> Jobs { get; } = new Dictionary<int, JobInfo>();
        public Dictionary<string, Java.Lang.Object> Widgets { get; } = new Dictionary<string, Java.Lang.Object>();
        public List<(string name, string email, string phone)> Contacts { get; } = new List<(string, string, string)>();
        public (double latitude, double longitude)? Location { get; set; }
        // Whether the person has enrolled a fingerprint on the device (none unless they say so); the device keeps it in its data.
        public bool FingerprintEnrolled
        {
            get => File.Exists(FingerprintFile);
            set
            {
                if (value)
                {
                    File.WriteAllText(FingerprintFile, "");
                }
                else
                {
                    File.Delete(FingerprintFile);
                }
            }
        }
        string FingerprintFile => Path.Combine(DataDirectory, "fingerprint");
        public bool AtHome { get; private set; }

        public Activity Top => stack.LastOrDefault();
        public Dialog TopDialog => dialogs.LastOrDefault(d => Top != null && ActivityOf(d.Context) == Top);
        public IEnumerable<(string kind, string prompt)> Requests => requests.Select(r => (r.kind, r.prompt)).ToList();

        internal static Activity ActivityOf(Context context)
        {
            while (context != null)
            {
                if (context is Activity activity)
                {
                    return activity;
                }
                var baseContext = (context as ContextWrapper)?.BaseContext;
                context = baseContext == context ? null : baseContext;
            }
            return null;
        }

        // Runs an action on the UI thread and waits for it.
        public T Run<T>(Func<T> action)
        {
            T result = default;
            Looper.MainLooper.Context.Send(_ => result = action(), null);
            return result;
        }

        public void Run(Action action) => Run(() => { action(); return 0; });

        // Waits until the UI thread has nothing due, nor anything the app put off for less than a second (a filter, a button shown
        // after a page turns), and no async work of the app is running (network calls included). What the app shows for a second
        // or longer is on the screen then.
        public bool Settle(int timeoutMillis = 30000)
        {
            var deadline = global::System.Environment.TickCount64 + timeoutMillis;
            var quietSince = -1L;
            while (global::System.Environment.TickCount64 < deadline)
            {
                if (Looper.MainLooper.IsIdle(1000))
                {
                    if (quietSince < 0)
                    {
                        quietSince = global::System.Environment.TickCount64;
                    }
                    else if (global::System.Environment.TickCount64 - quietSince >= 250)
                    {
                        return true;
                    }
                }
                else
                {
                    quietSince = -1;
                }
                Thread.Sleep(10);
            }
            return false;
        }

        // Boots the device: the app's Application object first, then (unless it stays on the home screen) the launcher activity.
        public void Start(bool launch = true)
        {
            Run(() =>
            {
                // An app's Application class has the (IntPtr, JniHandleOwnership) constructor, as Xamarin.Android's runtime wants.
                var app = Package.ApplicationType == null ? new Application()
                    : Package.ApplicationType.GetConstructor(global::System.Type.EmptyTypes) != null ? (Application)Activator.CreateInstance(Package.ApplicationType)
                    : (Application)Activator.CreateInstance(Package.ApplicationType, IntPtr.Zero, Android.Runtime.JniHandleOwnership.DoNotTransfer);
                Application.Context = app;
                app.OnCreate();
            });
            if (launch)
            {
                Launch();
            }
            else
            {
                AtHome = true;
                Settle();
            }
        }

        // Back to a switched-on phone with the app installed and not running: no activities, dialogs, notifications or news.
        public void Reset()
        {
            Run(() =>
            {
                foreach (var activity in stack.AsEnumerable().Reverse().ToList())
                {
                    Remove(activity);
                }
                dialogs.Clear();
                AtHome = true;
            });
            lock (requests)
            {
                foreach (var request in requests)
                {
                    request.answer.TrySetResult(null);
                }
                requests.Clear();
            }
            Settle();
            Toasts.Clear();
            OutgoingIntents.Clear();
            Notifications.Clear();
            Crashes.Clear();
            news.Clear();
        }

        // The launcher icon: brings the task back, or starts the launcher activity.
        public void Launch()
        {
            Run(() =>
            {
                if (stack.Count > 0)
                {
                    BringToFront();
                }
                else
                {
                    var intent = new Intent(Application.Context, Package.LauncherType).SetAction(Intent.ActionMain).AddCategory(Intent.CategoryLauncher);
                    StartActivity(Application.Context, intent.AddFlags(ActivityFlags.NewTask), -1, null);
                }
            });
            Settle();
        }

        internal Java.Lang.Object GetService(string name, Context context) => name switch
        {
            Context.LayoutInflaterService => LayoutInflater.From(context),
            Context.InputMethodService => new Android.Views.InputMethods.InputMethodManager(),
            Context.NotificationService => new NotificationManager(),
            Context.JobSchedulerService => new JobScheduler(),
            Context.WindowService => new WindowManager(),
            Context.ConnectivityService => new Android.Net.ConnectivityManager(),
            Context.LocationService => new Android.Locations.LocationManager(),
            _ => null
        };

        sealed class WindowManager : Java.Lang.Object, IWindowManager
        {
            public Display DefaultDisplay { get; } = new Display();
            public void AddView(View view, ViewGroup.LayoutParams @params)
            {
            }

            public void RemoveView(View view)
            {
            }
        }

        // ---- activities -------------------------------------------------------------------------------------

        internal void StartActivity(Context from, Intent intent, int requestCode, object requester)
        {
            var type = Package?.Resolve(intent);
            if (type == null)
            {
                // Another app's activity (the dialer, a map, a browser, the mail app): recorded, not opened.
                OutgoingIntents.Add(intent);
                news.Add("Intent to another app: " + intent);
                return;
            }
            var caller = ActivityOf(from);
            Looper.MainLooper.Post(() => Launch(type, new Intent(intent), caller, requestCode, requester));
        }

        void Launch(Type type, Intent intent, Activity caller, int requestCode, object requester)
        {
            var attribute = type.GetCustomAttributes(typeof(ActivityAttribute), true).OfType<ActivityAttribute>().FirstOrDefault();
            var singleTop = intent.Flags.HasFlag(ActivityFlags.SingleTop) || attribute?.LaunchMode == Android.Content.PM.LaunchMode.SingleTop;
            var top = Top;
            AtHome = false;
            if (intent.Flags.HasFlag(ActivityFlags.NewTask) && intent.Flags.HasFlag(ActivityFlags.ClearTask))
            {
                foreach (var old in stack.ToList())
                {
                    Remove(old);
                }
            }
            else if (intent.Flags.HasFlag(ActivityFlags.ClearTop) && stack.LastOrDefault(a => a.GetType() == type) is Activity existing)
            {
                foreach (var above in stack.Skip(stack.IndexOf(existing) + 1).Reverse().ToList())
                {
                    Remove(above);
                }
                if (singleTop)
                {
                    existing.Intent = intent;
                    existing.DispatchNewIntent(intent);
                    Resume(existing);
                    return;
                }
                Remove(existing);
            }
            else if (singleTop && top?.GetType() == type && !top.IsFinishing)
            {
                top.DispatchNewIntent(intent);
                Resume(top);
                return;
            }
            top = Top;
            var activity = (Activity)Activator.CreateInstance(type);
            activity.Intent = intent;
            activity.Caller = requestCode >= 0 ? caller : null;
            activity.RequestCode = requestCode;
            activity.Requester = requester;
            if (top != null && top.State == ActivityState.Resumed)
            {
                top.DispatchPause();
            }
            stack.Add(activity);
            activity.DispatchCreate(null);
            activity.DispatchStart(false);
            activity.DispatchResume();
            if (top != null && stack.Contains(top) && top.State == ActivityState.Paused)
            {
                top.DispatchSaveInstanceState();
                top.DispatchStop();
                if (top.GetType().GetCustomAttributes(typeof(ActivityAttribute), true).OfType<ActivityAttribute>().FirstOrDefault()?.NoHistory == true)
                {
                    Remove(top);
                }
            }
        }

        internal void Finish(Activity activity) => Looper.MainLooper.Post(() =>
        {
            if (!stack.Contains(activity))
            {
                if (activity.State != ActivityState.Destroyed && activity.State != ActivityState.Initialized)
                {
                    Stop(activity);
                    activity.DispatchDestroy();
                }
                return;
            }
            var wasTop = Top == activity;
            if (activity.State == ActivityState.Resumed)
            {
                activity.DispatchPause();
            }
            stack.Remove(activity);
            if (activity.Caller != null && activity.RequestCode >= 0)
            {
                var (code, result, data) = (activity.RequestCode, activity.ResultCode, activity.ResultData);
                if (activity.Requester is IFragment fragment)
                {
                    fragment.ActivityResult(code, result, data);
                }
                else
                {
                    activity.Caller.DispatchActivityResult(code, result, data);
                }
            }
            if (wasTop && Top != null && !AtHome)
            {
                Resume(Top);
            }
            Stop(activity);
            activity.DispatchDestroy();
        });

        void Resume(Activity activity)
        {
            if (activity.State == ActivityState.Stopped)
            {
                activity.DispatchStart(true);
            }
            if (activity.State != ActivityState.Resumed)
            {
                activity.DispatchResume();
            }
        }

        void Stop(Activity activity)
        {
            if (activity.State == ActivityState.Resumed)
            {
                activity.DispatchPause();
            }
            if (activity.State == ActivityState.Paused || activity.State == ActivityState.Started)
            {
                activity.DispatchStop();
            }
        }

        void Remove(Activity activity)
        {
            stack.Remove(activity);
            Stop(activity);
            if (activity.State != ActivityState.Destroyed)
            {
                activity.DispatchDestroy();
            }
        }

        // The home button: the task goes to the background.
        internal void GoHome()
        {
            AtHome = true;
            if (Top != null)
            {
                Top.DispatchSaveInstanceState();
                Stop(Top);
            }
        }

        void BringToFront()
        {
            AtHome = false;
            if (Top != null)
            {
                Resume(Top);
            }
        }

        // ---- dialogs, toasts, notifications -----------------------------------------------------------------

        internal void ShowDialog(Dialog dialog)
        {
            dialogs.Remove(dialog);
            dialogs.Add(dialog);
        }

        internal void HideDialog(Dialog dialog) => dialogs.Remove(dialog);

        internal void DismissDialogsOf(Activity activity)
        {
            foreach (var dialog in dialogs.Where(d => ActivityOf(d.Context) == activity).ToList())
            {
                dialogs.Remove(dialog);
            }
        }

        internal bool TopWindowOwner(Activity activity) => Top == activity && !AtHome && TopDialog == null;

        internal void ShowToast(string text)
        {
            Toasts.Add(text);
            news.Add("Toast: " + text);
        }

        internal void Notify(string tag, int id, Notification notification)
        {
            Notifications.RemoveAll(n => n.tag == tag && n.id == id);
            Notifications.Add((tag, id, notification));
            news.Add($"Notification {Notifications.Count}: {notification.Title} - {notification.Text}");
        }

        internal void CancelNotification(string tag, int? id) => Notifications.RemoveAll(n => id == null || (n.tag == tag && n.id == id));

        // ---- receivers, services, jobs ----------------------------------------------------------------------

        internal void SendBroadcast(Context from, Intent intent)
        {
            foreach (var type in Package?.Receivers(intent) ?? Enumerable.Empty<Type>())
            {
                Looper.MainLooper.Post(() => ((BroadcastReceiver)Activator.CreateInstance(type)).OnReceive(Application.Context, new Intent(intent)));
            }
        }

        internal ComponentName StartService(Context from, Intent intent)
        {
            var type = Package?.Resolve(intent, typeof(Service));
            if (type == null)
            {
                return null;
            }
            Looper.MainLooper.Post(() =>
            {
                // A started service runs until it is stopped: later starts go to the same instance.
                if (!services.TryGetValue(type, out var service))
                {
                    services[type] = service = (Service)Activator.CreateInstance(type);
                    service.OnCreate();
                }
                service.OnStartCommand(intent, StartCommandFlags.None, ++serviceStarts);
            });
            return new ComponentName(Application.Context, type);
        }

        // True when the service was running; it is destroyed.
        internal bool StopService(Intent intent)
        {
            var type = Package?.Resolve(intent, typeof(Service));
            if (type == null || !services.Remove(type, out var service))
            {
                return false;
            }
            Looper.MainLooper.Post(service.OnDestroy);
            return true;
        }

        // A push message: Firebase hands its extras to the app's service whose intent filter takes the messaging event.
        public void Push(IDictionary<string, string> extras)
        {
            var intent = new Intent("com.google.firebase.MESSAGING_EVENT");
            foreach (var extra in extras)
            {
                intent.PutExtra(extra.Key, extra.Value);
            }
            if (Run(() => StartService(Application.Context, intent)) == null)
            {
                news.Add("Push message not delivered: no service of the app takes " + intent.Action);
            }
            Settle();
        }

        internal void JobFinished(JobParameters parameters, bool reschedule)
        {
            if (!reschedule && Jobs.TryGetValue(parameters.JobId, out var job) && !job.IsPeriodic)
            {
                Jobs.Remove(parameters.JobId);
            }
        }

        // Runs each scheduled job once, as the scheduler would when its conditions are met.
        public void RunJobs()
        {
            Run(() =>
            {
                foreach (var job in Jobs.Values.ToList())
                {
                    var type = Package.Type(job.Service.ClassName);
                    var service = (JobService)Activator.CreateInstance(type);
                    service.OnCreate();
                    service.OnStartJob(new JobParameters(job.Id));
                }
            });
            Settle();
        }

        // The contacts provider's data table: the contacts the person added.
        internal Android.Database.ICursor Query(Android.Net.Uri uri, string[] projection, string selection, string[] selectionArgs) =>
            uri.ToString() == Android.Provider.ContactsContract.Data.ContentUri.ToString()
                ? new Android.Database.ContactsCursor(Contacts, projection)
                : throw new Java.Lang.IllegalArgumentException("Unknown URI " + uri);

        // ---- the hardware the person plays ------------------------------------------------------------------

        // A piece of hardware (scanner, card reader, fingerprint, sign-in) waits for the person's answer; null cancels.
        public Task<string> Request(string kind, string prompt)
        {
            var answer = new TaskCompletionSource<string>(TaskCreationOptions.RunContinuationsAsynchronously);
            lock (requests)
            {
                requests.Add((kind, prompt, answer));
            }
            news.Add("Waiting: " + prompt);
            return answer.Task;
        }

        // The same for a stand-in library: the answer comes back on the UI thread (the device is not kept busy while the
        // person thinks); with no device there is nobody to answer, as if they cancelled.
        public static void Ask(string kind, string prompt, Action<string> answered) =>
            (current?.Request(kind, prompt) ?? Task.FromResult<string>(null)).ContinueWith(t => Looper.MainLooper.Post(() => answered(t.Result)));

        public bool Answer(string kind, string value)
        {
            (string kind, string prompt, TaskCompletionSource<string> answer) request;
            lock (requests)
            {
                request = requests.FirstOrDefault(r => r.kind == kind);
                if (request.answer == null)
                {
                    return false;
                }
                requests.Remove(request);
            }
            Run(() => request.answer.SetResult(value));
            Settle();
            return true;
        }

        public void CancelRequests(string kind)
        {
            lock (requests)
            {
                foreach (var request in requests.Where(r => r.kind == kind).ToList())
                {
                    requests.Remove(request);
                    request.answer.TrySetResult(null);
                }
            }
        }

        // The news since the last call: toasts, notifications, intents to other apps, crashes, waiting hardware.
        public List<string> TakeNews()
        {
            var taken = news.ToList();
            news.Clear();
            return taken;
        }
    }

    // The installed app: its assembly, its resource ids (the generated Resource class), values, layouts and manifest.
    public sealed class Package
    {
        static readonly Dictionary<string, string> kinds = new Dictionary<string, string>
        {
            ["Animation"] = "anim", ["Attribute"] = "attr", ["Color"] = "color", ["Dimension"] = "dimen", ["Drawable"] = "drawable",
            ["Id"] = "id", ["Layout"] = "layout", ["String"] = "string", ["Style"] = "style", ["Xml"] = "xml", ["Array"] = "array"
        };
        readonly Dictionary<int, (string kind, string name)> byId = new Dictionary<int, (string, string)>();
        readonly Dictionary<(string kind, string name), int> byName = new Dictionary<(string, string), int>();
        readonly Dictionary<(string kind, string name), string> values = new Dictionary<(string, string), string>();
        readonly Dictionary<int, XElement> layouts = new Dictionary<int, XElement>();
        readonly Type[] types;

        internal Package(Assembly assembly)
        {
            Assembly = assembly;
            Name = assembly.GetName().Name.ToLowerInvariant();
            types = assembly.GetTypes();
            var resource = types.FirstOrDefault(t => t.Name == "Resource" && t.GetNestedType("Id") != null);
            foreach (var nested in resource?.GetNestedTypes() ?? new Type[0])
            {
                if (!kinds.TryGetValue(nested.Name, out var kind))
                {
                    continue;
                }
                foreach (var field in nested.GetFields(BindingFlags.Public | BindingFlags.Static).Where(f => f.FieldType == typeof(int)))
                {
                    var id = (int)field.GetValue(null);
                    byId[id] = (kind, field.Name);
                    byName[(kind, Key(kind, field.Name))] = id;
                }
            }
            foreach (var name in assembly.GetManifestResourceNames().Where(n => n.StartsWith("values/", StringComparison.Ordinal)))
            {
                using var stream = assembly.GetManifestResourceStream(name);
                foreach (var item in XDocument.Load(stream).Root.Elements())
                {
                    var kind = item.Name.LocalName == "item" ? item.Attribute("type")?.Value : item.Name.LocalName;
                    if (kind != null && item.Attribute("name") != null)
                    {
                        values[(kind, item.Attribute("name").Value.ToLowerInvariant())] = item.Value.Trim();
                    }
                }
            }
            LauncherType = types.FirstOrDefault(t => Attribute<ActivityAttribute>(t)?.MainLauncher == true);
            ApplicationType = types.FirstOrDefault(t => typeof(Application).IsAssignableFrom(t) && Attribute<ApplicationAttribute>(t) != null);
        }

        public Assembly Assembly { get; }
        public string Name { get; }
        public Type LauncherType { get; }
        public Type ApplicationType { get; }

        static T Attribute<T>(Type type) where T : System.Attribute => type.GetCustomAttributes(typeof(T), false).OfType<T>().FirstOrDefault();

        public Type Type(string fullName) => types.FirstOrDefault(t => t.FullName == fullName);

        public string GetName(int id) => byId.TryGetValue(id, out var entry) ? entry.name : AndroidIdName(id);

        static string AndroidIdName(int id) => typeof(Android.Resource.Id).GetFields().FirstOrDefault(f => (int)f.GetValue(null) == id)?.Name.ToLowerInvariant();

        // Ids keep their case, as aapt keeps it (StoreName and storeName are two ids); file names are lower-cased for aapt.
        static string Key(string kind, string name) => kind == "id" ? name : name.ToLowerInvariant();

        public int? IdOf(string kind, string name)
        {
            if (byName.TryGetValue((kind, Key(kind, name)), out var id))
            {
                return id;
            }
            var android = typeof(Android.Resource.Id).GetFields().FirstOrDefault(f => string.Equals(f.Name, name.Replace("_", ""), StringComparison.OrdinalIgnoreCase));
            return kind == "id" && android != null ? (int)android.GetValue(null) : null;
        }

        // "@+id/x", "@id/x", "@android:id/x", "@layout/x" to an id.
        public int? ResolveId(string reference)
        {
            if (reference == null || !reference.StartsWith("@", StringComparison.Ordinal))
            {
                return null;
            }
            var parts = reference.TrimStart('@', '+').Replace("android:", "").Split('/');
            return parts.Length == 2 ? IdOf(parts[0], parts[1]) : null;
        }

        public string ResolveString(string value)
        {
            if (value == null || !value.StartsWith("@string/", StringComparison.Ordinal))
            {
                return value;
            }
            return values.TryGetValue(("string", value.Substring(8).ToLowerInvariant()), out var text) ? text : value;
        }

        public string GetValue(string kind, int id) =>
            byId.TryGetValue(id, out var entry) && values.TryGetValue((kind, entry.name.ToLowerInvariant()), out var value) ? value : null;

        public int GetColor(int id)
        {
            var value = GetValue("color", id)?.TrimStart('#');
            if (value == null)
            {
                return 0;
            }
            var argb = Convert.ToUInt32(value, 16);
            return (int)(value.Length <= 6 ? argb | 0xff000000 : argb);
        }

        // Dimensions as written ("16dp", "12sp", "2px"): the stand-in's screen has one pixel a dp.
        public float GetDimension(int id)
        {
            var value = GetValue("dimen", id);
            return value == null ? 0 : float.Parse(new string(value.TakeWhile(c => char.IsDigit(c) || c == '.' || c == '-').ToArray()), global::System.Globalization.CultureInfo.InvariantCulture);
        }

        public XElement Layout(int id)
        {
            lock (layouts)
            {
                if (layouts.TryGetValue(id, out var known))
                {
                    return known;
                }
                if (!byId.TryGetValue(id, out var entry) || entry.kind != "layout")
                {
                    throw new Android.Content.Res.Resources.NotFoundException("Resource ID #0x" + id.ToString("x") + " is not a layout");
                }
                using var stream = Assembly.GetManifestResourceStream("layout/" + entry.name + ".xml")
                    ?? throw new Android.Content.Res.Resources.NotFoundException("Layout file layout/" + entry.name + ".xml is not in the app");
                return layouts[id] = XDocument.Load(stream).Root;
            }
        }

        public Stream OpenAsset(string fileName) => Assembly.GetManifestResourceStream("assets/" + fileName);

        // An explicit intent names its class; an implicit one is matched against the components' intent filters.
        public Type Resolve(Intent intent, Type kind = null)
        {
            kind ??= typeof(Activity);
            if (intent.Component != null)
            {
                var type = Type(intent.Component.ClassName) ?? LoadedType(intent.Component.ClassName);
                return type != null && kind.IsAssignableFrom(type) ? type : null;
            }
            return Matching(intent, kind).FirstOrDefault();
        }

        // A component of a stand-in library that the app uses (the card reader, the scanner, Facebook's sign-in).
        static Type LoadedType(string fullName) => AppDomain.CurrentDomain.GetAssemblies().Select(a => a.GetType(fullName)).FirstOrDefault(t => t != null);

        public IEnumerable<Type> Receivers(Intent intent) =>
            intent.Component != null ? new[] { Type(intent.Component.ClassName) }.Where(t => t != null) : Matching(intent, typeof(BroadcastReceiver));

        IEnumerable<Type> Matching(Intent intent, Type kind) =>
            types.Where(t => kind.IsAssignableFrom(t) && !t.IsAbstract)
                .Where(t => t.GetCustomAttributes(typeof(IntentFilterAttribute), false).OfType<IntentFilterAttribute>().Any(f => Matches(f, intent)));

        static bool Matches(IntentFilterAttribute filter, Intent intent)
        {
            if (intent.Action == null || !filter.Actions.Contains(intent.Action))
            {
                return false;
            }
            if (filter.DataScheme == null)
            {
                return intent.Data == null;
            }
            var data = intent.Data;
            return data != null && data.Scheme == filter.DataScheme
                && (filter.DataHost == null || data.Host == filter.DataHost)
                && (filter.DataPathPrefix == null || (data.Path ?? "").StartsWith(filter.DataPathPrefix, StringComparison.Ordinal))
                && (filter.DataPath == null || data.Path == filter.DataPath);
        }

        public Type WidgetProvider => types.FirstOrDefault(t => typeof(BroadcastReceiver).IsAssignableFrom(t)
            && t.GetCustomAttributes(typeof(MetaDataAttribute), false).OfType<MetaDataAttribute>().Any(m => m.Name == "android.appwidget.provider"));
    }
}
