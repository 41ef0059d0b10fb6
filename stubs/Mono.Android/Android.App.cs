// Stand-in for Mono.Android's Android.App types: the application, activities with Android's lifecycle, framework
// fragments, dialogs, services, notifications, pending intents and the manifest attributes. The stand-in device
// (AndroidDevice.Device) starts and stops activities; a host without a device can drive one with the Perform* calls.
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using AndroidDevice;

namespace Android.App
{
    public enum Result
    {
        Canceled = 0,
        Ok = -1,
        FirstUser = 1
    }

    public class Application : ContextWrapper
    {
        static Context context;
        readonly List<IActivityLifecycleCallbacks> callbacks = new List<IActivityLifecycleCallbacks>();

        public Application()
        {
        }

        protected Application(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        // The process's application object: the app's own once the device has created it.
        public static Context Context
        {
            get => context ??= new Application();
            internal set => context = value;
        }

        public override Context ApplicationContext => this;

        public virtual void OnCreate()
        {
        }

        public virtual void OnLowMemory()
        {
        }

        public void RegisterActivityLifecycleCallbacks(IActivityLifecycleCallbacks callback) => callbacks.Add(callback);

        internal void Notify(Action<IActivityLifecycleCallbacks> call)
        {
            foreach (var callback in callbacks.ToList())
            {
                call(callback);
            }
        }

        public interface IActivityLifecycleCallbacks : IJavaObject
        {
            void OnActivityCreated(Activity activity, Bundle savedInstanceState);
            void OnActivityStarted(Activity activity);
            void OnActivityResumed(Activity activity);
            void OnActivityPaused(Activity activity);
            void OnActivityStopped(Activity activity);
            void OnActivitySaveInstanceState(Activity activity, Bundle outState);
            void OnActivityDestroyed(Activity activity);
        }
    }

    public class Activity : ContextThemeWrapper
    {
        Window window;
        FragmentManager fragmentManager;
        string title;
        readonly Dictionary<Type, FragmentEngine> engines = new Dictionary<Type, FragmentEngine>();

        public Activity()
        {
        }

        protected Activity(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        // Where the activity stands in its lifecycle; the device moves it.
        public ActivityState State { get; internal set; }
        internal int RequestCode { get; set; } = -1;
        internal Activity Caller { get; set; }
        internal object Requester { get; set; }
        internal Result ResultCode { get; private set; } = Result.Canceled;
        internal Intent ResultData { get; private set; }

        public Intent Intent { get; set; }
        public Window Window => window ??= new Window(this);
        public LayoutInflater LayoutInflater => LayoutInflater.From(this);
        public MenuInflater MenuInflater => new MenuInflater(this);
        public FragmentManager FragmentManager => fragmentManager ??= new FragmentManager(Engine(typeof(Fragment)));
        public Application Application => Application.Context as Application;
        public bool IsFinishing { get; private set; }
        public bool IsDestroyed => State == ActivityState.Destroyed;
        public bool HasWindowFocus => State == ActivityState.Resumed && Device.System.TopWindowOwner(this);
        public View CurrentFocus => Window.CurrentFocus;
        public IWindowManager WindowManager => (IWindowManager)GetSystemService(WindowService);
        public ScreenOrientation RequestedOrientation { get; set; }
        public virtual ComponentName ComponentName => new ComponentName(this, GetType());
        public ActionBar ActionBar { get; } = new ActionBar();

        public string Title
        {
            get => title ?? GetType().GetCustomAttributes(typeof(ActivityAttribute), true).OfType<ActivityAttribute>().FirstOrDefault()?.Label;
            set
            {
                title = value;
                OnTitleChanged(value);
            }
        }

        protected virtual void OnTitleChanged(string title)
        {
        }

        // The fragment engine of a fragment family (framework or support) hosted by this activity.
        public FragmentEngine Engine(Type fragmentBase)
        {
            if (!engines.TryGetValue(fragmentBase, out var engine))
            {
                engines[fragmentBase] = engine = new FragmentEngine(this, null);
                engine.MoveTo(FragmentEngine.HostState(State));
            }
            return engine;
        }

        internal IEnumerable<FragmentEngine> Engines => engines.Values.ToList();

        protected virtual void OnCreate(Bundle savedInstanceState)
        {
        }

        protected virtual void OnPostCreate(Bundle savedInstanceState)
        {
        }

        protected virtual void OnStart()
        {
        }

        protected virtual void OnRestart()
        {
        }

        protected virtual void OnResume()
        {
        }

        protected virtual void OnPostResume()
        {
        }

        protected virtual void OnPause()
        {
        }

        protected virtual void OnStop()
        {
        }

        protected virtual void OnDestroy()
        {
        }

        protected virtual void OnNewIntent(Intent intent)
        {
        }

        protected virtual void OnSaveInstanceState(Bundle outState)
        {
        }

        protected virtual void OnRestoreInstanceState(Bundle savedInstanceState)
        {
        }

        protected virtual void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
        }

        public virtual void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
        }

        public virtual void OnBackPressed()
        {
            if (Engines.Any(e => e.PopBackStack()))
            {
                return;
            }
            Finish();
        }

        public virtual bool OnKeyDown([GeneratedEnum] Keycode keyCode, KeyEvent e)
        {
            if (keyCode == Keycode.Back)
            {
                e.StartTracking();
                return true;
            }
            return false;
        }

        public virtual bool OnKeyUp([GeneratedEnum] Keycode keyCode, KeyEvent e)
        {
            if (keyCode == Keycode.Back && e.IsTracking && !e.IsCanceled)
            {
                OnBackPressed();
                return true;
            }
            return false;
        }

        public virtual bool OnOptionsItemSelected(IMenuItem item)
        {
            if (item.ItemId == Android.Resource.Id.Home)
            {
                return OnNavigateUp();
            }
            return false;
        }

        public virtual bool OnNavigateUp()
        {
            Finish();
            return true;
        }

        public virtual void OnLowMemory()
        {
        }

        public virtual void SetContentView(int layoutResID) => Window.SetContentView(LayoutInflater.Inflate(layoutResID, Window.ContentParent, false));
        public virtual void SetContentView(View view) => Window.SetContentView(view);

        public View FindViewById(int id) => Window.FindViewById(id);
        public T FindViewById<T>(int id) where T : View => (T)Window.FindViewById(id);

        public bool RequestWindowFeature(WindowFeatures featureId) => true;

        public void RunOnUiThread(Action action)
        {
            if (Looper.MainLooper.IsCurrentThread)
            {
                action();
            }
            else
            {
                Looper.MainLooper.Post(action);
            }
        }

        public void RunOnUiThread(Java.Lang.IRunnable action) => RunOnUiThread(action.Run);

        public virtual void StartActivityForResult(Intent intent, int requestCode) => Device.System.StartActivity(this, intent, requestCode, null);
        public void StartActivityForResult(Type type, int requestCode) => StartActivityForResult(new Intent(this, type), requestCode);

        public void SetResult(Result resultCode) => SetResult(resultCode, null);

        public void SetResult(Result resultCode, Intent data)
        {
            ResultCode = resultCode;
            ResultData = data;
        }

        public virtual void Finish()
        {
            if (!IsFinishing)
            {
                IsFinishing = true;
                Device.System.Finish(this);
            }
        }

        // The stand-in device grants every permission it is asked for.
        public void RequestPermissions(string[] permissions, int requestCode) =>
            Looper.MainLooper.Post(() => OnRequestPermissionsResult(requestCode, permissions, permissions.Select(p => Permission.Granted).ToArray()));

        // The device's side of the lifecycle: each call moves the activity and its fragments one step, as Android does.
        internal void DispatchCreate(Bundle savedInstanceState)
        {
            State = ActivityState.Created;
            OnCreate(savedInstanceState);
            Application?.Notify(c => c.OnActivityCreated(this, savedInstanceState));
            if (savedInstanceState != null)
            {
                OnRestoreInstanceState(savedInstanceState);
            }
            OnPostCreate(savedInstanceState);
            foreach (var engine in Engines)
            {
                engine.MoveTo(FragmentState.ActivityCreated);
            }
        }

        internal void DispatchStart(bool restart)
        {
            if (restart)
            {
                OnRestart();
            }
            State = ActivityState.Started;
            OnStart();
            Application?.Notify(c => c.OnActivityStarted(this));
            foreach (var engine in Engines)
            {
                engine.MoveTo(FragmentState.Started);
            }
        }

        internal void DispatchActivityResult(int requestCode, Result resultCode, Intent data) => OnActivityResult(requestCode, resultCode, data);

        internal void DispatchNewIntent(Intent intent) => OnNewIntent(intent);

        internal void DispatchResume()
        {
            State = ActivityState.Resumed;
            OnResume();
            Application?.Notify(c => c.OnActivityResumed(this));
            foreach (var engine in Engines)
            {
                engine.MoveTo(FragmentState.Resumed);
            }
            OnPostResume();
        }

        internal void DispatchPause()
        {
            foreach (var engine in Engines)
            {
                engine.MoveTo(FragmentState.Started);
            }
            State = ActivityState.Paused;
            OnPause();
            Application?.Notify(c => c.OnActivityPaused(this));
        }

        internal Bundle DispatchSaveInstanceState()
        {
            var outState = new Bundle();
            OnSaveInstanceState(outState);
            foreach (var engine in Engines)
            {
                engine.SaveState();
            }
            Application?.Notify(c => c.OnActivitySaveInstanceState(this, outState));
            return outState;
        }

        internal void DispatchStop()
        {
            foreach (var engine in Engines)
            {
                engine.MoveTo(FragmentState.ActivityCreated);
            }
            State = ActivityState.Stopped;
            OnStop();
            Application?.Notify(c => c.OnActivityStopped(this));
        }

        internal void DispatchDestroy()
        {
            foreach (var engine in Engines)
            {
                engine.MoveTo(FragmentState.Initial);
            }
            State = ActivityState.Destroyed;
            Device.System.DismissDialogsOf(this);
            OnDestroy();
            Application?.Notify(c => c.OnActivityDestroyed(this));
        }

        // A host without the device (a test or an example) drives an activity itself.
        public void PerformCreate(Bundle savedInstanceState) => DispatchCreate(savedInstanceState);
        public void PerformStart() => DispatchStart(false);
        public void PerformResume() => DispatchResume();
        public void PerformPause() => DispatchPause();
        public void PerformStop() => DispatchStop();
        public void PerformDestroy() => DispatchDestroy();
    }

    public class ListActivity : Activity
    {
        ListView listView;

        public ListView ListView => listView ??= FindViewById(Android.Resource.Id.List) as ListView ?? CreateList();

        public IListAdapter ListAdapter
        {
            get => ListView.Adapter;
            set => ListView.Adapter = value;
        }

        ListView CreateList()
        {
            var list = new ListView(this) { Id = Android.Resource.Id.List };
            list.ItemClick += (s, e) => OnListItemClick(list, e.View, e.Position, e.Id);
            SetContentView(list);
            return list;
        }

        protected virtual void OnListItemClick(ListView l, View v, int position, long id)
        {
        }
    }

    public class ActionBar : Java.Lang.Object
    {
        public bool IsShowing { get; private set; } = true;
        public string Title { get; set; }

        public void Show() => IsShowing = true;
        public void Hide() => IsShowing = false;
        public void SetDisplayHomeAsUpEnabled(bool value)
        {
        }

        public class LayoutParams : ViewGroup.MarginLayoutParams
        {
            public LayoutParams(int width, int height) : base(width, height)
            {
            }
        }
    }

    // Framework fragments (Android.App.Fragment), moved through their lifecycle by their manager's engine.
    public class Fragment : Java.Lang.Object, IFragment
    {
        public Fragment()
        {
        }

        protected Fragment(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        FragmentRecord IFragment.Record { get; } = new FragmentRecord();
        FragmentRecord Record => ((IFragment)this).Record;

        public Activity Activity => Record.Engine?.Activity;
        public Context Context => Activity;
        public Bundle Arguments { get; set; }
        public View View => Record.View;
        public int Id => Record.Id;
        public string Tag => Record.Tag;
        public bool IsAdded => Record.Engine != null && !Record.Removing;
        public bool IsDetached => Record.Detached;
        public bool IsHidden => Record.Hidden;
        public bool IsVisible => IsAdded && !IsHidden && View != null && Record.State >= FragmentState.Started;
        public virtual bool UserVisibleHint { get; set; } = true;
        public Fragment TargetFragment { get; private set; }
        public int TargetRequestCode { get; private set; }
        public FragmentManager FragmentManager => Record.Engine == null ? null : new FragmentManager(Record.Engine);
        public FragmentManager ChildFragmentManager => new FragmentManager(Record.ChildEngine(this));
        public LayoutInflater LayoutInflater => LayoutInflater.From(Activity);
        public Android.Content.Res.Resources Resources => Activity.Resources;

        public void SetTargetFragment(Fragment fragment, int requestCode)
        {
            TargetFragment = fragment;
            TargetRequestCode = requestCode;
        }

        public virtual void SetMenuVisibility(bool menuVisible)
        {
        }

        public string GetString(int resId) => Resources.GetString(resId);

        public virtual void OnAttach(Context context) => OnAttach(context as Activity);

        public virtual void OnAttach(Activity activity)
        {
        }

        public virtual void OnCreate(Bundle savedInstanceState)
        {
        }

        public virtual View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState) => null;

        public virtual void OnViewCreated(View view, Bundle savedInstanceState)
        {
        }

        public virtual void OnActivityCreated(Bundle savedInstanceState)
        {
        }

        public virtual void OnStart()
        {
        }

        public virtual void OnResume()
        {
        }

        public virtual void OnPause()
        {
        }

        public virtual void OnStop()
        {
        }

        public virtual void OnDestroyView()
        {
        }

        public virtual void OnDestroy()
        {
        }

        public virtual void OnDetach()
        {
        }

        public virtual void OnSaveInstanceState(Bundle outState)
        {
        }

        public virtual void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
        }

        public virtual void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
        }

        public virtual void OnHiddenChanged(bool hidden)
        {
        }

        public virtual void OnLowMemory()
        {
        }

        public void StartActivity(Intent intent) => Activity.StartActivity(intent);
        public void StartActivityForResult(Intent intent, int requestCode) => Device.System.StartActivity(Activity, intent, requestCode, this);

        public void RequestPermissions(string[] permissions, int requestCode) =>
            Looper.MainLooper.Post(() => OnRequestPermissionsResult(requestCode, permissions, permissions.Select(p => Permission.Granted).ToArray()));

        void IFragment.Attach(Context context) => OnAttach(context);
        void IFragment.Create(Bundle state) => OnCreate(state);
        View IFragment.CreateView(LayoutInflater inflater, ViewGroup container, Bundle state) => OnCreateView(inflater, container, state);
        void IFragment.ViewCreated(View view, Bundle state) => OnViewCreated(view, state);
        void IFragment.ActivityCreated(Bundle state) => OnActivityCreated(state);
        void IFragment.Start() => OnStart();
        void IFragment.Resume() => OnResume();
        void IFragment.Pause() => OnPause();
        void IFragment.Stop() => OnStop();
        void IFragment.DestroyView() => OnDestroyView();
        void IFragment.Destroy() => OnDestroy();
        void IFragment.Detach() => OnDetach();
        void IFragment.SaveState(Bundle outState) => OnSaveInstanceState(outState);
        void IFragment.ActivityResult(int requestCode, Result resultCode, Intent data) => OnActivityResult(requestCode, resultCode, data);
        void IFragment.HiddenChanged(bool hidden) => OnHiddenChanged(hidden);
    }

    public class FragmentManager : Java.Lang.Object
    {
        readonly FragmentEngine engine;

        internal FragmentManager(FragmentEngine engine)
        {
            this.engine = engine;
        }

        internal FragmentEngine Engine => engine;

        public int BackStackEntryCount => engine.BackStackCount;
        public FragmentTransaction BeginTransaction() => new FragmentTransaction(engine);
        public Fragment FindFragmentById(int id) => engine.FindById(id) as Fragment;
        public T FindFragmentById<T>(int id) where T : Fragment => (T)FindFragmentById(id);
        public Fragment FindFragmentByTag(string tag) => engine.FindByTag(tag) as Fragment;
        public T FindFragmentByTag<T>(string tag) where T : Fragment => (T)FindFragmentByTag(tag);
        public bool ExecutePendingTransactions() => engine.ExecutePending();
        public void PopBackStack() => Looper.MainLooper.Post(() => engine.PopBackStack());
        public bool PopBackStackImmediate() => engine.PopBackStack();
    }

    public class FragmentTransaction : Java.Lang.Object
    {
        readonly FragmentTransactionCore core;

        internal FragmentTransaction(FragmentEngine engine)
        {
            core = new FragmentTransactionCore(engine);
        }

        public FragmentTransaction Add(Fragment fragment, string tag) { core.Add(0, fragment, tag); return this; }
        public FragmentTransaction Add(int containerViewId, Fragment fragment) { core.Add(containerViewId, fragment, null); return this; }
        public FragmentTransaction Add(int containerViewId, Fragment fragment, string tag) { core.Add(containerViewId, fragment, tag); return this; }
        public FragmentTransaction Replace(int containerViewId, Fragment fragment) { core.Replace(containerViewId, fragment, null); return this; }
        public FragmentTransaction Replace(int containerViewId, Fragment fragment, string tag) { core.Replace(containerViewId, fragment, tag); return this; }
        public FragmentTransaction Remove(Fragment fragment) { core.Remove(fragment); return this; }
        public FragmentTransaction Show(Fragment fragment) { core.Show(fragment, true); return this; }
        public FragmentTransaction Hide(Fragment fragment) { core.Show(fragment, false); return this; }
        public FragmentTransaction AddToBackStack(string name) { core.AddToBackStack(); return this; }
        public FragmentTransaction SetCustomAnimations(int enter, int exit) => this;
        public FragmentTransaction SetCustomAnimations(int enter, int exit, int popEnter, int popExit) => this;
        public int Commit() => core.Commit();
        public int CommitAllowingStateLoss() => core.Commit();
        public void CommitNow() => core.CommitNow();
    }

    public class DialogFragment : Fragment, IDialogInterfaceOnDismissListener, IDialogInterfaceOnCancelListener
    {
        readonly DialogFragmentCore core;

        public DialogFragment()
        {
            core = new DialogFragmentCore(this);
        }

        public Dialog Dialog => core.Dialog;
        public bool Cancelable { get => core.Cancelable; set => core.Cancelable = value; }
        public bool ShowsDialog { get => core.ShowsDialog; set => core.ShowsDialog = value; }

        public virtual Dialog OnCreateDialog(Bundle savedInstanceState) => new Dialog(Activity);

        public virtual void Show(FragmentManager manager, string tag) => manager.BeginTransaction().Add(this, tag).Commit();
        public virtual void Dismiss() => core.Dismiss(() => FragmentManager?.BeginTransaction().Remove(this).CommitAllowingStateLoss());

        public virtual void OnDismiss(IDialogInterface dialog) => core.OnDismiss(() => FragmentManager?.BeginTransaction().Remove(this).CommitAllowingStateLoss());

        public virtual void OnCancel(IDialogInterface dialog)
        {
        }

        public override void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);
            core.Create(() => OnCreateDialog(savedInstanceState), View);
        }

        public override void OnStart()
        {
            base.OnStart();
            core.Show();
        }

        public override void OnStop()
        {
            base.OnStop();
            core.Hide();
        }

        public override void OnDestroyView()
        {
            base.OnDestroyView();
            core.Destroy();
        }
    }

    // A dialog window over its activity: its own view tree, shown and dismissed through the device.
    public class Dialog : Java.Lang.Object, IDialogInterface
    {
        Window window;

        public Dialog(Context context) : this(context, 0)
        {
        }

        public Dialog(Context context, int themeResId)
        {
            Context = context;
        }

        protected Dialog(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public Context Context { get; }
        public Window Window => window ??= new Window(Context);
        public LayoutInflater LayoutInflater => LayoutInflater.From(Context);
        public bool IsShowing { get; private set; }
        public bool Cancelable { get; private set; } = true;
        public string Title { get; private set; }
        public View CurrentFocus => Window.CurrentFocus;
        internal bool Created { get; private set; }

        public event EventHandler DismissEvent;
        public event EventHandler CancelEvent;
        public event EventHandler ShowEvent;
        public event EventHandler<DialogKeyEventArgs> KeyPress;

        IDialogInterfaceOnDismissListener dismissListener;
        IDialogInterfaceOnCancelListener cancelListener;

        protected virtual void OnCreate(Bundle savedInstanceState)
        {
        }

        protected virtual void OnStart()
        {
        }

        protected virtual void OnStop()
        {
        }

        public virtual void OnBackPressed()
        {
            if (Cancelable)
            {
                Cancel();
            }
        }

        public void SetContentView(int layoutResID) => Window.SetContentView(LayoutInflater.Inflate(layoutResID, Window.ContentParent, false));
        public void SetContentView(View view) => Window.SetContentView(view);
        public View FindViewById(int id) => Window.FindViewById(id);
        public T FindViewById<T>(int id) where T : View => (T)Window.FindViewById(id);
        public bool RequestWindowFeature(int featureId) => true;
        public void SetTitle(string title) => Title = title;
        public void SetCancelable(bool flag) => Cancelable = flag;

        public void SetOnDismissListener(IDialogInterfaceOnDismissListener listener) => dismissListener = listener;
        public void SetOnCancelListener(IDialogInterfaceOnCancelListener listener) => cancelListener = listener;

        internal void EnsureCreated()
        {
            if (!Created)
            {
                Created = true;
                OnCreate(null);
            }
        }

        public virtual void Show()
        {
            if (IsShowing)
            {
                return;
            }
            EnsureCreated();
            IsShowing = true;
            OnStart();
            Device.System.ShowDialog(this);
            ShowEvent?.Invoke(this, EventArgs.Empty);
        }

        public void Hide()
        {
            if (IsShowing)
            {
                IsShowing = false;
                Device.System.HideDialog(this);
            }
        }

        public virtual void Dismiss()
        {
            var wasShowing = IsShowing;
            Hide();
            if (wasShowing)
            {
                OnStop();
                DismissEvent?.Invoke(this, EventArgs.Empty);
                dismissListener?.OnDismiss(this);
            }
        }

        public virtual void Cancel()
        {
            CancelEvent?.Invoke(this, EventArgs.Empty);
            cancelListener?.OnCancel(this);
            Dismiss();
        }

        internal bool DispatchKey(KeyEvent e)
        {
            var args = new DialogKeyEventArgs(false, e.KeyCode, e);
            KeyPress?.Invoke(this, args);
            return args.Handled;
        }
    }

    public class DialogKeyEventArgs : EventArgs
    {
        public DialogKeyEventArgs(bool handled, Keycode keyCode, KeyEvent e)
        {
            Handled = handled;
            KeyCode = keyCode;
            Event = e;
        }

        public bool Handled { get; set; }
        public Keycode KeyCode { get; }
        public KeyEvent Event { get; }
    }

    public enum DialogButtonType
    {
        Positive = -1,
        Negative = -2,
        Neutral = -3
    }

    // An alert: title, message or items, and up to three buttons (ids android:button1..3), built as a view tree.
    public class AlertDialog : Dialog
    {
        internal readonly AlertDialogContent Content;

        protected AlertDialog(Context context) : base(context)
        {
            Content = new AlertDialogContent(this);
        }

        public void SetMessage(string message) => Content.Message = message;
        public new void SetTitle(string title) => Content.Title = title;
        public void SetView(View view) => Content.View = view;
        public void SetButton(int whichButton, string text, EventHandler<DialogClickEventArgs> handler) => Content.SetButton(whichButton, text, handler);
        public Button GetButton(int whichButton) => Content.GetButton(whichButton);
        public ListView ListView => Content.List;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            Content.Build();
        }

        public class Builder : Java.Lang.Object
        {
            readonly AlertDialog dialog;

            public Builder(Context context)
            {
                dialog = new AlertDialog(context);
            }

            public Builder(Context context, int themeResId) : this(context)
            {
            }

            public Context Context => dialog.Context;

            public Builder SetTitle(string title) { dialog.Content.Title = title; return this; }
            public Builder SetTitle(int titleId) => SetTitle(dialog.Context.GetString(titleId));
            public Builder SetMessage(string message) { dialog.Content.Message = message; return this; }
            public Builder SetMessage(int messageId) => SetMessage(dialog.Context.GetString(messageId));
            public Builder SetView(View view) { dialog.Content.View = view; return this; }
            public Builder SetView(int layoutResId) => SetView(LayoutInflater.From(dialog.Context).Inflate(layoutResId, null));
            public Builder SetCancelable(bool cancelable) { dialog.SetCancelable(cancelable); return this; }
            public Builder SetIcon(int iconId) => this;
            public Builder SetPositiveButton(string text, EventHandler<DialogClickEventArgs> handler) { dialog.Content.SetButton((int)DialogButtonType.Positive, text, handler); return this; }
            public Builder SetNegativeButton(string text, EventHandler<DialogClickEventArgs> handler) { dialog.Content.SetButton((int)DialogButtonType.Negative, text, handler); return this; }
            public Builder SetPositiveButton(int textId, EventHandler<DialogClickEventArgs> handler) => SetPositiveButton(dialog.Context.GetString(textId), handler);
            public Builder SetNegativeButton(int textId, EventHandler<DialogClickEventArgs> handler) => SetNegativeButton(dialog.Context.GetString(textId), handler);
            public Builder SetItems(string[] items, EventHandler<DialogClickEventArgs> handler) { dialog.Content.SetItems(items, handler); return this; }
            public Builder SetOnDismissListener(IDialogInterfaceOnDismissListener listener) { dialog.SetOnDismissListener(listener); return this; }
            public Builder SetOnCancelListener(IDialogInterfaceOnCancelListener listener) { dialog.SetOnCancelListener(listener); return this; }

            public AlertDialog Create() => dialog;

            public AlertDialog Show()
            {
                dialog.Show();
                return dialog;
            }
        }
    }

    public class ProgressDialog : AlertDialog
    {
        public ProgressDialog(Context context) : base(context)
        {
        }

        public bool Indeterminate { get; set; }

        public static ProgressDialog Show(Context context, string title, string message)
        {
            var dialog = new ProgressDialog(context);
            dialog.SetTitle(title);
            dialog.SetMessage(message);
            dialog.Show();
            return dialog;
        }
    }

    // The date picker: a dialog whose DatePicker the person sets, and a button that hands the date on.
    public class DatePickerDialog : AlertDialog
    {
        readonly EventHandler<DateSetEventArgs> callback;

        public DatePickerDialog(Context context, EventHandler<DateSetEventArgs> callback, int year, int month, int dayOfMonth) : base(context)
        {
            this.callback = callback;
            DatePicker = new DatePicker(context);
            DatePicker.UpdateDate(year, month, dayOfMonth);
            Content.View = DatePicker;
            Content.SetButton((int)DialogButtonType.Positive, "OK", (s, e) => this.callback?.Invoke(this, new DateSetEventArgs(DatePicker.Year, DatePicker.Month, DatePicker.DayOfMonth)));
            Content.SetButton((int)DialogButtonType.Negative, "Cancel", null);
        }

        public DatePicker DatePicker { get; }

        public void UpdateDate(int year, int month, int dayOfMonth) => DatePicker.UpdateDate(year, month, dayOfMonth);

        public class DateSetEventArgs : EventArgs
        {
            public DateSetEventArgs(int year, int monthOfYear, int dayOfMonth)
            {
                Year = year;
                MonthOfYear = monthOfYear;
                DayOfMonth = dayOfMonth;
            }

            public int Year { get; }
            public int MonthOfYear { get; }
            public int DayOfMonth { get; }
            public DateTime Date => new DateTime(Year, MonthOfYear + 1, DayOfMonth);
        }
    }

    public class Service : ContextWrapper
    {
        public Service()
        {
        }

        protected Service(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public Application Application => Application.Context as Application;

        public virtual void OnCreate()
        {
        }

        public virtual StartCommandResult OnStartCommand(Intent intent, StartCommandFlags flags, int startId) => StartCommandResult.NotSticky;

        public virtual void OnDestroy()
        {
        }
    }

    public enum StartCommandResult
    {
        NotSticky = 2
    }

    [Flags]
    public enum StartCommandFlags
    {
        None = 0
    }

    // A pending intent: what is sent when a widget button or a notification is tapped.
    public class PendingIntent : Java.Lang.Object
    {
        PendingIntent(Context context, Intent intent, bool broadcast)
        {
            Context = context;
            Intent = new Intent(intent);
            IsBroadcast = broadcast;
        }

        public Context Context { get; }
        public Intent Intent { get; }
        public bool IsBroadcast { get; }

        public static PendingIntent GetActivity(Context context, int requestCode, Intent intent, PendingIntentFlags flags) => new PendingIntent(context, intent, false);
        public static PendingIntent GetBroadcast(Context context, int requestCode, Intent intent, PendingIntentFlags flags) => new PendingIntent(context, intent, true);

        // As the system sends it: a broadcast to the receivers, or an activity started outside any activity.
        public void Send()
        {
            if (IsBroadcast)
            {
                Application.Context.SendBroadcast(Intent);
            }
            else
            {
                Device.System.StartActivity(Application.Context, new Intent(Intent).AddFlags(ActivityFlags.NewTask), -1, null);
            }
        }
    }

    [Flags]
    public enum PendingIntentFlags
    {
        None = 0,
        OneShot = 0x40000000
    }

    public class Notification : Java.Lang.Object
    {
        public string Title { get; internal set; }
        public string Text { get; internal set; }
        public string ChannelId { get; internal set; }
        public PendingIntent ContentIntent { get; internal set; }
        public bool AutoCancel { get; internal set; }

        public class Builder : Java.Lang.Object
        {
            readonly Notification notification = new Notification();

            public Builder(Context context)
            {
            }

            public Builder(Context context, string channelId)
            {
                notification.ChannelId = channelId;
            }

            public Builder SetSmallIcon(int icon) => this;
            public Builder SetContentTitle(string title) { notification.Title = title; return this; }
            public Builder SetContentText(string text) { notification.Text = text; return this; }
            public Builder SetAutoCancel(bool autoCancel) { notification.AutoCancel = autoCancel; return this; }
            public Builder SetSound(Android.Net.Uri sound) => this;
            public Builder SetContentIntent(PendingIntent intent) { notification.ContentIntent = intent; return this; }
            public Notification Build() => notification;
        }
    }

    public enum NotificationImportance
    {
        None = 0,
        Min = 1,
        Default = 3,
        Max = 5
    }

    public class NotificationChannel : Java.Lang.Object
    {
        public NotificationChannel(string id, string name, NotificationImportance importance)
        {
            Id = id;
            Name = name;
            Importance = importance;
        }

        public string Id { get; }
        public string Name { get; }
        public NotificationImportance Importance { get; }
        public string Description { get; set; }
    }

    // The device's notification shade: the notifications and channels the app posted.
    public class NotificationManager : Java.Lang.Object
    {
        internal NotificationManager()
        {
        }

        public void Notify(int id, Notification notification) => Device.System.Notify(null, id, notification);
        public void Notify(string tag, int id, Notification notification) => Device.System.Notify(tag, id, notification);
        public void Cancel(int id) => Device.System.CancelNotification(null, id);
        public void CreateNotificationChannel(NotificationChannel channel) => Device.System.Channels[channel.Id] = channel;
        public void DeleteNotificationChannel(string channelId) => Device.System.Channels.Remove(channelId);
    }

    [AttributeUsage(AttributeTargets.Class)]
    public sealed class ActivityAttribute : Attribute
    {
        public string Label { get; set; }
        public string Theme { get; set; }
        public bool MainLauncher { get; set; }
        public bool NoHistory { get; set; }
        public string Name { get; set; }
        public int Icon { get; set; }
        public ScreenOrientation ScreenOrientation { get; set; }
        public LaunchMode LaunchMode { get; set; }
        public SoftInput WindowSoftInputMode { get; set; }
        public bool Exported { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public sealed class ApplicationAttribute : Attribute
    {
        public string Label { get; set; }
        public string Theme { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public sealed class ServiceAttribute : Attribute
    {
        public string Permission { get; set; }
        public bool Enabled { get; set; }
        public bool Exported { get; set; }
        public string Name { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public sealed class IntentFilterAttribute : Attribute
    {
        public IntentFilterAttribute(string[] actions)
        {
            Actions = actions;
        }

        public string[] Actions { get; }
        public string[] Categories { get; set; }
        public string DataScheme { get; set; }
        public string DataHost { get; set; }
        public string DataPathPrefix { get; set; }
        public string DataPath { get; set; }
        public bool AutoVerify { get; set; }
        public int Priority { get; set; }
        public string Label { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class MetaDataAttribute : Attribute
    {
        public MetaDataAttribute(string name)
        {
            Name = name;
        }

        public string Name { get; }
        public string Resource { get; set; }
        public string Value { get; set; }
    }
}

namespace Android.App.Job
{
    public abstract class JobService : Service
    {
        public abstract bool OnStartJob(JobParameters @params);
        public abstract bool OnStopJob(JobParameters @params);

        public void JobFinished(JobParameters @params, bool wantsReschedule) => Device.System.JobFinished(@params, wantsReschedule);
    }

    public class JobParameters : Java.Lang.Object
    {
        internal JobParameters(int jobId)
        {
            JobId = jobId;
        }

        public int JobId { get; }
    }

    public enum NetworkType
    {
        None = 0,
        Any = 1
    }

    public class JobInfo : Java.Lang.Object
    {
        JobInfo()
        {
        }

        public int Id { get; private set; }
        public ComponentName Service { get; private set; }
        public long IntervalMillis { get; private set; }
        public bool IsPeriodic => IntervalMillis > 0;
        public NetworkType NetworkType { get; private set; }

        public class Builder : Java.Lang.Object
        {
            readonly JobInfo info = new JobInfo();

            public Builder(int jobId, ComponentName jobService)
            {
                info.Id = jobId;
                info.Service = jobService;
            }

            public Builder SetRequiredNetworkType(NetworkType networkType) { info.NetworkType = networkType; return this; }
            public Builder SetPeriodic(long intervalMillis) { info.IntervalMillis = intervalMillis; return this; }
            public JobInfo Build() => info;
        }
    }

    // The job scheduler keeps the jobs; the device runs them when asked to.
    public class JobScheduler : Java.Lang.Object
    {
        public const int ResultSuccess = 1;

        internal JobScheduler()
        {
        }

        public int Schedule(JobInfo job)
        {
            Device.System.Jobs[job.Id] = job;
            return ResultSuccess;
        }

        public void Cancel(int jobId) => Device.System.Jobs.Remove(jobId);
    }
}

namespace Android
{
    // The framework's own resource ids (android.R).
    public static class Resource
    {
        public static class Id
        {
            public const int Home = 0x0102002c;
            public const int Content = 0x01020002;
            public const int List = 0x0102000a;
            public const int Button1 = 0x01020019;
            public const int Button2 = 0x0102001a;
            public const int Button3 = 0x0102001b;
            public const int Message = 0x0102000b;
            public const int Title = 0x01020016;
        }

        public static class Layout
        {
            public const int SimpleListItem1 = 0x01090003;
            public const int SimpleSpinnerItem = 0x01090008;
            public const int SimpleDropDownItem1Line = 0x0109000a;
        }

        public static class Style
        {
            public const int ThemeDialog = 0x01030008;
            public const int ThemeTranslucentNoTitleBar = 0x0103000f;
        }

        public static class Color
        {
            public const int Transparent = 0x0106000d;
            public const int White = 0x0106000b;
            public const int Black = 0x0106000c;
        }
    }
}
