// Stand-in for Mono.Android's Android.OS types: the main thread's looper (one UI thread with a message queue and a
// SynchronizationContext), handlers, bundles, the build version and the device's folders.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

namespace Android.OS
{
    public sealed class Looper : Java.Lang.Object
    {
        static Looper main;
        readonly List<(long due, long delay, long seq, Action action, object token)> queue = new List<(long, long, long, Action, object)>();
        long seq;
        int outstanding;

        Looper()
        {
            Thread = new Thread(Loop) { IsBackground = true, Name = "main" };
            Context = new LooperSynchronizationContext(this);
        }

        // The UI thread starts with the first use of the main looper.
        public static Looper MainLooper
        {
            get
            {
                lock (typeof(Looper))
                {
                    if (main == null)
                    {
                        main = new Looper();
                        main.Thread.Start();
                    }
                    return main;
                }
            }
        }

        public Thread Thread { get; }
        public SynchronizationContext Context { get; }
        public bool IsCurrentThread => System.Threading.Thread.CurrentThread == Thread;

        // Called with each exception that escapes a message: on a device the app would crash.
        public event Action<System.Exception> UncaughtException;

        internal void Post(Action action, long delayMillis = 0, object token = null)
        {
            lock (queue)
            {
                queue.Add((System.Environment.TickCount64 + Math.Max(0, delayMillis), delayMillis, seq++, action, token));
                Monitor.PulseAll(queue);
            }
        }

        internal void Remove(object token)
        {
            lock (queue)
            {
                queue.RemoveAll(m => token == null || Equals(m.token, token));
            }
        }

        // True when no message is due, none was posted for less than shorterThan milliseconds later, and no async void
        // method of the app is still running.
        public bool IsIdle(long shorterThan = 0)
        {
            lock (queue)
            {
                var now = System.Environment.TickCount64;
                return Volatile.Read(ref outstanding) == 0 && !busy && !queue.Any(m => m.due <= now || m.delay < shorterThan);
            }
        }

        bool busy;

        void Loop()
        {
            SynchronizationContext.SetSynchronizationContext(Context);
            while (true)
            {
                Action action;
                lock (queue)
                {
                    busy = false;
                    while (true)
                    {
                        var now = System.Environment.TickCount64;
                        var next = queue.OrderBy(m => m.due).ThenBy(m => m.seq).FirstOrDefault();
                        if (next.action != null && next.due <= now)
                        {
                            queue.Remove(next);
                            action = next.action;
                            busy = true;
                            break;
                        }
                        Monitor.Wait(queue, next.action == null ? 1000 : (int)Math.Min(1000, next.due - now));
                    }
                }
                try
                {
                    action();
                }
                catch (System.Exception e)
                {
                    if (UncaughtException == null)
                    {
                        Console.Error.WriteLine("FATAL EXCEPTION: main\n" + e);
                    }
                    UncaughtException?.Invoke(e);
                }
            }
        }

        sealed class LooperSynchronizationContext : SynchronizationContext
        {
            readonly Looper looper;

            public LooperSynchronizationContext(Looper looper)
            {
                this.looper = looper;
            }

            public override void Post(SendOrPostCallback d, object state) => looper.Post(() => d(state));

            public override void Send(SendOrPostCallback d, object state)
            {
                if (looper.IsCurrentThread)
                {
                    d(state);
                    return;
                }
                using (var done = new ManualResetEventSlim())
                {
                    System.Exception error = null;
                    looper.Post(() =>
                    {
                        try { d(state); } catch (System.Exception e) { error = e; } finally { done.Set(); }
                    });
                    done.Wait();
                    if (error != null) throw error;
                }
            }

            // async void methods count themselves here: the device waits for them to finish.
            public override void OperationStarted() => Interlocked.Increment(ref looper.outstanding);
            public override void OperationCompleted() => Interlocked.Decrement(ref looper.outstanding);
            public override SynchronizationContext CreateCopy() => this;
        }
    }

    public class Handler : Java.Lang.Object
    {
        readonly Looper looper;

        public Handler() : this(Looper.MainLooper)
        {
        }

        public Handler(Looper looper)
        {
            this.looper = looper ?? Looper.MainLooper;
        }

        public Looper Looper => looper;

        public bool Post(Action action)
        {
            looper.Post(action, 0, this);
            return true;
        }

        public bool Post(Java.Lang.IRunnable runnable) => Post(runnable.Run);

        public bool PostDelayed(Action action, long delayMillis)
        {
            looper.Post(action, delayMillis, this);
            return true;
        }

        public bool PostDelayed(Java.Lang.IRunnable runnable, long delayMillis) => PostDelayed(runnable.Run, delayMillis);

        public void RemoveCallbacksAndMessages(Java.Lang.Object token) => looper.Remove(this);
    }

    // A bundle keeps its values as they were put; a parcelable is kept as the object itself.
    public class Bundle : Java.Lang.Object
    {
        readonly Dictionary<string, object> values = new Dictionary<string, object>();

        public Bundle()
        {
        }

        public Bundle(Bundle other)
        {
            if (other != null)
            {
                PutAll(other);
            }
        }

        public bool IsEmpty => values.Count == 0;
        public int Size() => values.Count;
        public ICollection<string> KeySet() => values.Keys.ToList();
        public bool ContainsKey(string key) => values.ContainsKey(key);
        public void Clear() => values.Clear();
        public void PutAll(Bundle other)
        {
            foreach (var pair in other.values)
            {
                values[pair.Key] = pair.Value;
            }
        }

        public Java.Lang.Object Get(string key) => values.TryGetValue(key, out var value) ? ToJava(value) : null;

        static Java.Lang.Object ToJava(object value) => value switch
        {
            Java.Lang.Object o => o,
            string s => new Java.Lang.String(s),
            int i => new Java.Lang.Integer(i),
            bool b => new Java.Lang.Boolean(b),
            string[] list => new Java.Lang.String("[" + string.Join(", ", list) + "]"),
            null => null,
            _ => new Java.Lang.String(value.ToString())
        };

        T Read<T>(string key, T fallback) => values.TryGetValue(key, out var value) && value is T typed ? typed : fallback;

        public void PutString(string key, string value) => values[key] = value;
        public string GetString(string key) => Read<string>(key, null);
        public string GetString(string key, string defaultValue) => Read(key, defaultValue);
        public void PutInt(string key, int value) => values[key] = value;
        public int GetInt(string key) => Read(key, 0);
        public int GetInt(string key, int defaultValue) => Read(key, defaultValue);
        public void PutLong(string key, long value) => values[key] = value;
        public long GetLong(string key) => Read(key, 0L);
        public long GetLong(string key, long defaultValue) => Read(key, defaultValue);
        public void PutDouble(string key, double value) => values[key] = value;
        public double GetDouble(string key) => Read(key, 0d);
        public void PutFloat(string key, float value) => values[key] = value;
        public float GetFloat(string key) => Read(key, 0f);
        public void PutBoolean(string key, bool value) => values[key] = value;
        public bool GetBoolean(string key) => Read(key, false);
        public bool GetBoolean(string key, bool defaultValue) => Read(key, defaultValue);
        public void PutStringArray(string key, string[] value) => values[key] = value;
        public void PutIntArray(string key, int[] value) => values[key] = value;
        public int[] GetIntArray(string key) => Read<int[]>(key, null);
        public void PutParcelable(string key, IParcelable value) => values[key] = value;
        public Java.Lang.Object GetParcelable(string key) => Read<Java.Lang.Object>(key, null);
        public void PutSerializable(string key, Java.IO.ISerializable value) => values[key] = value;
        public void PutBundle(string key, Bundle value) => values[key] = value;
    }

    public interface IParcelable : Android.Runtime.IJavaObject
    {
    }

    public interface IBinder : Android.Runtime.IJavaObject
    {
    }

    public enum BuildVersionCodes
    {
        Lollipop = 21,
        M = 23,
        N = 24,
        O = 26,
        P = 28,
        Q = 29,
        R = 30
    }

    public static class Build
    {
        public static string Manufacturer => "Stand-in";
        public static string Model => "Android stand-in device";

        public static class VERSION
        {
            // The stand-in device runs Android 11.
            public static BuildVersionCodes SdkInt => BuildVersionCodes.R;
            public static string Release => "11";
        }
    }

    public static class Environment
    {
        public const string DirectoryDocuments = "Documents";

        // The device's shared storage is a folder under this machine's temporary directory.
        public static Java.IO.File ExternalStorageDirectory { get; } =
            new Java.IO.File(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "android-stand-in", "storage"));
    }
}

namespace Java.IO
{
    public interface ISerializable : Android.Runtime.IJavaObject
    {
    }
}
