// Part of the Mono.Android stand-in: what Android's framework does behind the app's calls — the layout inflater, the
// fragment managers' engine (transactions, back stack, lifecycle with the host) and the content of alert dialogs.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Util;
using Android.Views;
using Android.Widget;

namespace AndroidDevice
{
    public enum ActivityState
    {
        Initialized,
        Created,
        Started,
        Resumed,
        Paused,
        Stopped,
        Destroyed
    }

    public enum FragmentState
    {
        Initial,
        Attached,
        Created,
        ViewCreated,
        ActivityCreated,
        Started,
        Resumed
    }

    // What the engine calls on a fragment; the framework and the support fragments implement it.
    public interface IFragment
    {
        FragmentRecord Record { get; }
        void Attach(Context context);
        void Create(Bundle state);
        View CreateView(LayoutInflater inflater, ViewGroup container, Bundle state);
        void ViewCreated(View view, Bundle state);
        void ActivityCreated(Bundle state);
        void Start();
        void Resume();
        void Pause();
        void Stop();
        void DestroyView();
        void Destroy();
        void Detach();
        void SaveState(Bundle outState);
        void ActivityResult(int requestCode, Result resultCode, Intent data);
        void HiddenChanged(bool hidden);
    }

    public sealed class FragmentRecord
    {
        FragmentEngine child;

        public FragmentEngine Engine { get; internal set; }
        public FragmentState State { get; internal set; }
        public int Id { get; internal set; }
        public string Tag { get; internal set; }
        public int ContainerId { get; internal set; }
        public View View { get; internal set; }
        public bool InLayout { get; internal set; }
        public bool Hidden { get; internal set; }
        public bool Removing { get; internal set; }
        public bool Detached { get; internal set; }

        public FragmentEngine ChildEngine(IFragment owner)
        {
            if (child == null)
            {
                child = new FragmentEngine(Engine?.Activity, owner);
                child.MoveTo(State);
            }
            return child;
        }

        internal FragmentEngine ExistingChild => child;
    }

    // One fragment manager: the fragments it holds, its pending transactions and back stack, moved with its host.
    public sealed class FragmentEngine
    {
        [ThreadStatic] static IFragment creatingView;
        readonly List<IFragment> added = new List<IFragment>();
        readonly List<FragmentTransactionCore> pending = new List<FragmentTransactionCore>();
        readonly Stack<FragmentTransactionCore> backStack = new Stack<FragmentTransactionCore>();
        FragmentState hostState;
        int commits;

        internal FragmentEngine(Activity activity, IFragment parent)
        {
            Activity = activity;
            Parent = parent;
        }

        public Activity Activity { get; }
        public IFragment Parent { get; }
        public int BackStackCount => backStack.Count;

        internal static FragmentState HostState(ActivityState state) => state switch
        {
            ActivityState.Created => FragmentState.ActivityCreated,
            ActivityState.Started or ActivityState.Paused => FragmentState.Started,
            ActivityState.Resumed => FragmentState.Resumed,
            ActivityState.Stopped => FragmentState.ActivityCreated,
            _ => FragmentState.Initial
        };

        public IFragment FindById(int id) => added.LastOrDefault(f => f.Record.Id == id || f.Record.ContainerId == id) ??
            added.Select(f => f.Record.ExistingChild?.FindById(id)).FirstOrDefault(f => f != null);

        public IFragment FindByTag(string tag) => added.LastOrDefault(f => f.Record.Tag == tag) ??
            added.Select(f => f.Record.ExistingChild?.FindByTag(tag)).FirstOrDefault(f => f != null);

        // A <fragment> tag of a layout: the fragment is created and its view made while the layout inflates.
        internal static View InflateFragment(Context context, Type type, int id, string tag)
        {
            var activity = Device.ActivityOf(context) ?? throw new InflateException("A <fragment> needs an activity to host it");
            var root = type;
            while (root.BaseType != null && typeof(IFragment).IsAssignableFrom(root.BaseType))
            {
                root = root.BaseType;
            }
            var engine = creatingView != null && root.IsInstanceOfType(creatingView) ? creatingView.Record.ChildEngine(creatingView) : activity.Engine(root);
            var fragment = engine.added.FirstOrDefault(f => f.Record.InLayout && f.Record.Id == id && type.IsInstanceOfType(f));
            if (fragment == null)
            {
                fragment = (IFragment)Activator.CreateInstance(type);
                fragment.Record.Id = id;
                fragment.Record.Tag = tag;
                fragment.Record.InLayout = true;
                engine.added.Add(fragment);
            }
            engine.Move(fragment, FragmentState.ViewCreated);
            Looper.MainLooper.Post(() => engine.Move(fragment, engine.hostState));
            return fragment.Record.View;
        }

        internal int Enqueue(FragmentTransactionCore transaction)
        {
            pending.Add(transaction);
            Looper.MainLooper.Post(() => ExecutePending());
            return ++commits;
        }

        public bool ExecutePending()
        {
            var any = pending.Count > 0;
            while (pending.Count > 0)
            {
                var transaction = pending[0];
                pending.RemoveAt(0);
                Execute(transaction, false);
            }
            return any;
        }

        internal void Execute(FragmentTransactionCore transaction, bool pop)
        {
            if (!pop && transaction.Ops.Count == 0)
            {
                transaction.Ops.AddRange(transaction.Build().ToList());
            }
            var ops = pop ? transaction.Ops.AsEnumerable().Reverse() : transaction.Ops;
            foreach (var op in ops)
            {
                var kind = pop ? op.Undo : op.Kind;
                switch (kind)
                {
                    case OpKind.Add:
                        op.Fragment.Record.ContainerId = op.ContainerId;
                        op.Fragment.Record.Tag = op.Tag ?? op.Fragment.Record.Tag;
                        op.Fragment.Record.Id = op.ContainerId;
                        op.Fragment.Record.Removing = false;
                        if (!added.Contains(op.Fragment))
                        {
                            added.Add(op.Fragment);
                        }
                        Move(op.Fragment, hostState);
                        break;
                    case OpKind.Remove:
                        op.Fragment.Record.Removing = true;
                        Move(op.Fragment, FragmentState.Initial);
                        added.Remove(op.Fragment);
                        break;
                    case OpKind.Show:
                    case OpKind.Hide:
                        op.Fragment.Record.Hidden = kind == OpKind.Hide;
                        if (op.Fragment.Record.View != null)
                        {
                            op.Fragment.Record.View.Visibility = kind == OpKind.Hide ? ViewStates.Gone : ViewStates.Visible;
                        }
                        op.Fragment.HiddenChanged(kind == OpKind.Hide);
                        break;
                }
            }
            if (!pop && transaction.BackStack)
            {
                backStack.Push(transaction);
            }
        }

        // What Replace removes is known only when the transaction runs.
        internal IEnumerable<IFragment> InContainer(int containerId) => added.Where(f => f.Record.ContainerId == containerId && containerId != 0).ToList();

        public bool PopBackStack()
        {
            ExecutePending();
            if (backStack.Count == 0)
            {
                return false;
            }
            Execute(backStack.Pop(), true);
            return true;
        }

        internal void MoveTo(FragmentState state)
        {
            hostState = state;
            foreach (var fragment in added.ToList())
            {
                Move(fragment, state);
            }
        }

        internal void SaveState()
        {
            foreach (var fragment in added.ToList())
            {
                fragment.SaveState(new Bundle());
            }
        }

        void Move(IFragment fragment, FragmentState target)
        {
            var record = fragment.Record;
            while (record.State < target)
            {
                switch (record.State)
                {
                    case FragmentState.Initial:
                        record.Engine = this;
                        fragment.Attach(Activity);
                        break;
                    case FragmentState.Attached:
                        fragment.Create(null);
                        break;
                    case FragmentState.Created:
                        if (record.View == null)
                        {
                            var container = record.InLayout || record.ContainerId == 0 ? null : Container(record.ContainerId);
                            var outer = creatingView;
                            creatingView = fragment;
                            try
                            {
                                record.View = fragment.CreateView(LayoutInflater.From(Activity), container, null);
                            }
                            finally
                            {
                                creatingView = outer;
                            }
                            if (record.View != null && container != null)
                            {
                                if (record.View.Parent is ViewGroup parent)
                                {
                                    parent.RemoveView(record.View);
                                }
                                container.AddView(record.View);
                            }
                            if (record.View != null)
                            {
                                if (record.Hidden)
                                {
                                    record.View.Visibility = ViewStates.Gone;
                                }
                                fragment.ViewCreated(record.View, null);
                            }
                        }
                        break;
                    case FragmentState.ViewCreated:
                        fragment.ActivityCreated(null);
                        break;
                    case FragmentState.ActivityCreated:
                        fragment.Start();
                        break;
                    case FragmentState.Started:
                        fragment.Resume();
                        break;
                }
                record.State++;
                record.ExistingChild?.MoveTo(record.State);
            }
            while (record.State > target)
            {
                record.ExistingChild?.MoveTo(record.State - 1);
                switch (record.State)
                {
                    case FragmentState.Resumed:
                        fragment.Pause();
                        break;
                    case FragmentState.Started:
                        fragment.Stop();
                        break;
                    case FragmentState.ActivityCreated:
                        fragment.DestroyView();
                        if (!record.InLayout && record.View?.Parent is ViewGroup parent)
                        {
                            parent.RemoveView(record.View);
                        }
                        record.View = record.InLayout ? record.View : null;
                        record.State = FragmentState.Created;
                        continue;
                    case FragmentState.ViewCreated:
                        break;
                    case FragmentState.Created:
                        fragment.Destroy();
                        break;
                    case FragmentState.Attached:
                        fragment.Detach();
                        record.Engine = null;
                        break;
                }
                record.State--;
            }
        }

        ViewGroup Container(int id)
        {
            var view = Parent != null ? Parent.Record.View?.FindViewById(id) : Activity.FindViewById(id);
            return view as ViewGroup ?? throw new Java.Lang.IllegalArgumentException("No view found for id 0x" + id.ToString("x") + " for fragment");
        }
    }

    internal enum OpKind
    {
        Add,
        Remove,
        Show,
        Hide
    }

    internal sealed class FragmentOp
    {
        public OpKind Kind;
        public OpKind Undo;
        public IFragment Fragment;
        public int ContainerId;
        public string Tag;
    }

    public sealed class FragmentTransactionCore
    {
        readonly FragmentEngine engine;
        readonly List<(string kind, int container, IFragment fragment, string tag)> requests = new List<(string, int, IFragment, string)>();
        bool committed;

        public FragmentTransactionCore(FragmentEngine engine)
        {
            this.engine = engine;
        }

        internal List<FragmentOp> Ops { get; } = new List<FragmentOp>();
        internal bool BackStack { get; private set; }

        public void Add(int containerId, IFragment fragment, string tag) => requests.Add(("add", containerId, fragment, tag));
        public void Replace(int containerId, IFragment fragment, string tag) => requests.Add(("replace", containerId, fragment, tag));
        public void Remove(IFragment fragment) => requests.Add(("remove", 0, fragment, null));
        public void Show(IFragment fragment, bool show) => requests.Add((show ? "show" : "hide", 0, fragment, null));
        public void AddToBackStack() => BackStack = true;

        public int Commit()
        {
            if (committed)
            {
                throw new Java.Lang.IllegalStateException("commit already called");
            }
            committed = true;
            return engine.Enqueue(this);
        }

        public void CommitNow()
        {
            committed = true;
            engine.Execute(this, false);
        }

        // Turns the requests into operations when the transaction runs (a replace removes what its container holds then).
        internal IEnumerable<FragmentOp> Build()
        {
            foreach (var (kind, container, fragment, tag) in requests)
            {
                switch (kind)
                {
                    case "replace":
                        foreach (var old in engine.InContainer(container))
                        {
                            yield return new FragmentOp { Kind = OpKind.Remove, Undo = OpKind.Add, Fragment = old, ContainerId = container, Tag = old.Record.Tag };
                        }
                        yield return new FragmentOp { Kind = OpKind.Add, Undo = OpKind.Remove, Fragment = fragment, ContainerId = container, Tag = tag };
                        break;
                    case "add":
                        yield return new FragmentOp { Kind = OpKind.Add, Undo = OpKind.Remove, Fragment = fragment, ContainerId = container, Tag = tag };
                        break;
                    case "remove":
                        yield return new FragmentOp { Kind = OpKind.Remove, Undo = OpKind.Add, Fragment = fragment, ContainerId = fragment.Record.ContainerId, Tag = fragment.Record.Tag };
                        break;
                    default:
                        yield return new FragmentOp { Kind = kind == "show" ? OpKind.Show : OpKind.Hide, Undo = kind == "show" ? OpKind.Hide : OpKind.Show, Fragment = fragment };
                        break;
                }
            }
        }
    }

    // The dialog of a DialogFragment: made from OnCreateDialog with the fragment's view, shown while the fragment is started.
    public sealed class DialogFragmentCore
    {
        readonly IFragment owner;
        bool dismissed;

        public DialogFragmentCore(IFragment owner)
        {
            this.owner = owner;
        }

        public Dialog Dialog { get; private set; }
        public bool Cancelable { get; set; } = true;
        public bool ShowsDialog { get; set; } = true;

        public void Create(Func<Dialog> create, View view)
        {
            if (!ShowsDialog || Dialog != null)
            {
                return;
            }
            dismissed = false;
            Dialog = create();
            if (view != null)
            {
                if (view.Parent is ViewGroup parent)
                {
                    parent.RemoveView(view);
                }
                Dialog.SetContentView(view);
            }
            Dialog.SetCancelable(Cancelable);
            if (owner is IDialogInterfaceOnDismissListener dismiss)
            {
                Dialog.SetOnDismissListener(dismiss);
            }
            if (owner is IDialogInterfaceOnCancelListener cancel)
            {
                Dialog.SetOnCancelListener(cancel);
            }
        }

        public void Show() => Dialog?.Show();
        public void Hide() => Dialog?.Hide();

        public void Dismiss(Action remove)
        {
            if (dismissed)
            {
                return;
            }
            dismissed = true;
            Dialog?.Dismiss();
            remove();
        }

        public void OnDismiss(Action remove)
        {
            if (!dismissed)
            {
                dismissed = true;
                remove();
            }
        }

        public void Destroy()
        {
            if (Dialog != null)
            {
                dismissed = true;
                Dialog.Dismiss();
                Dialog = null;
            }
        }
    }

    // An alert dialog's views: title, message or item list, the custom view, and the buttons android:button1..3.
    public sealed class AlertDialogContent
    {
        readonly Dialog dialog;
        readonly Dictionary<int, (string text, EventHandler<DialogClickEventArgs> handler)> buttons = new Dictionary<int, (string, EventHandler<DialogClickEventArgs>)>();
        readonly Dictionary<int, Button> built = new Dictionary<int, Button>();
        string[] items;
        EventHandler<DialogClickEventArgs> itemHandler;

        public AlertDialogContent(Dialog dialog)
        {
            this.dialog = dialog;
        }

        public string Title { get; set; }
        public string Message { get; set; }
        public View View { get; set; }
        public ListView List { get; private set; }

        public void SetButton(int which, string text, EventHandler<DialogClickEventArgs> handler) => buttons[which] = (text, handler);

        public void SetItems(string[] items, EventHandler<DialogClickEventArgs> handler)
        {
            this.items = items;
            itemHandler = handler;
        }

        public Button GetButton(int which) => built.TryGetValue(which, out var button) ? button : null;

        public void Build()
        {
            var context = dialog.Context;
            var root = new LinearLayout(context) { Orientation = Orientation.Vertical };
            if (Title != null)
            {
                root.AddView(new TextView(context) { Id = Android.Resource.Id.Title, Text = Title });
            }
            if (Message != null)
            {
                root.AddView(new TextView(context) { Id = Android.Resource.Id.Message, Text = Message });
            }
            if (items != null)
            {
                List = new ListView(context) { Id = Android.Resource.Id.List };
                List.Adapter = new ArrayAdapter<string>(context, Android.Resource.Layout.SimpleListItem1, items);
                List.ItemClick += (s, e) =>
                {
                    itemHandler?.Invoke(dialog, new DialogClickEventArgs(e.Position));
                    dialog.Dismiss();
                };
                root.AddView(List);
            }
            if (View != null)
            {
                if (View.Parent is ViewGroup parent)
                {
                    parent.RemoveView(View);
                }
                root.AddView(View);
            }
            foreach (var which in new[] { (int)DialogButtonType.Positive, (int)DialogButtonType.Negative, (int)DialogButtonType.Neutral })
            {
                if (!buttons.TryGetValue(which, out var spec))
                {
                    continue;
                }
                var id = which == (int)DialogButtonType.Positive ? Android.Resource.Id.Button1 : which == (int)DialogButtonType.Negative ? Android.Resource.Id.Button2 : Android.Resource.Id.Button3;
                var button = new Button(context) { Id = id, Text = spec.text };
                button.Click += (s, e) =>
                {
                    spec.handler?.Invoke(dialog, new DialogClickEventArgs(which));
                    dialog.Dismiss();
                };
                built[which] = button;
                root.AddView(button);
            }
            dialog.SetContentView(root);
        }
    }

    // A layout element's attributes, resolved against the app's resources.
    public sealed class LayoutAttributes : Java.Lang.Object, IAttributeSet
    {
        const string AndroidNs = "http://schemas.android.com/apk/res/android";
        readonly XElement element;
        readonly Package package;

        internal LayoutAttributes(XElement element, Package package)
        {
            this.element = element;
            this.package = package;
        }

        public int AttributeCount => element.Attributes().Count();
        public string GetAttributeName(int index) => element.Attributes().ElementAt(index).Name.LocalName;
        public string GetAttributeValue(int index) => element.Attributes().ElementAt(index).Value;
        public string GetAttributeValue(string ns, string name) => (ns == null ? element.Attribute(name) : element.Attribute(XName.Get(name, ns)))?.Value;

        string Android(string name) => element.Attribute(XName.Get(name, AndroidNs))?.Value;

        public int Id => package.ResolveId(Android("id")) ?? -1;
        public string Text => package.ResolveString(Android("text"));
        public string Hint => package.ResolveString(Android("hint"));
        public bool Enabled => Android("enabled") != "false";
        public bool Checked => Android("checked") == "true";
        public ViewStates Visibility => Android("visibility") switch { "gone" => ViewStates.Gone, "invisible" => ViewStates.Invisible, _ => ViewStates.Visible };
    }

    internal static class Inflater
    {
        static readonly Dictionary<string, Type> types = new Dictionary<string, Type>();
        [ThreadStatic] static int depth;

        public static View Inflate(Context context, int layoutId, ViewGroup root, bool attachToRoot)
        {
            var package = Device.Current?.Package ?? throw new InflateException("No app package is installed on the device to inflate layout 0x" + layoutId.ToString("x"));
            var element = package.Layout(layoutId);
            depth++;
            try
            {
                if (element.Name.LocalName == "merge")
                {
                    if (root == null || !attachToRoot)
                    {
                        throw new InflateException("<merge /> can be used only with a valid ViewGroup root and attachToRoot=true");
                    }
                    AddChildren(context, element, root, package);
                    return root;
                }
                var view = Create(context, element, package);
                if (root != null)
                {
                    // As on Android, a layout inflated for a parent gets layout params from it (the layouts give no sizes).
                    view.LayoutParameters ??= new ViewGroup.LayoutParams(ViewGroup.LayoutParams.WrapContent, ViewGroup.LayoutParams.WrapContent);
                }
                if (attachToRoot && root != null)
                {
                    root.AddView(view);
                    return root;
                }
                return view;
            }
            finally
            {
                depth--;
            }
        }

        static View Create(Context context, XElement element, Package package)
        {
            var tag = element.Name.LocalName;
            var attrs = new LayoutAttributes(element, package);
            if (tag == "include")
            {
                var included = package.Layout(package.ResolveId(element.Attribute("layout")?.Value) ?? throw new InflateException("<include> without a layout"));
                var view = Create(context, included, package);
                if (attrs.Id != -1)
                {
                    view.Id = attrs.Id;
                }
                return view;
            }
            if (tag == "fragment")
            {
                var name = attrs.GetAttributeValue("http://schemas.android.com/apk/res/android", "name") ?? attrs.GetAttributeValue(null, "class");
                var view = FragmentEngine.InflateFragment(context, ViewType(name), attrs.Id, attrs.GetAttributeValue("http://schemas.android.com/apk/res/android", "tag"));
                if (view != null && view.Id == -1)
                {
                    view.Id = attrs.Id;
                }
                return view ?? new FrameLayout(context) { Id = attrs.Id };
            }
            var type = ViewType(tag == "view" ? element.Attribute("class").Value : tag);
            var ctor = type.GetConstructor(new[] { typeof(Context), typeof(IAttributeSet) });
            View created;
            try
            {
                created = ctor != null ? (View)ctor.Invoke(new object[] { context, attrs }) : (View)Activator.CreateInstance(type, context);
            }
            catch (TargetInvocationException e)
            {
                throw new InflateException("Binary XML file: Error inflating class " + tag + ": " + e.InnerException?.Message, e.InnerException);
            }
            if (ctor == null)
            {
                created.Id = attrs.Id;
                created.Visibility = attrs.Visibility;
            }
            if (created is ViewGroup group)
            {
                AddChildren(context, element, group, package);
            }
            created.FinishInflate();
            return created;
        }

        static void AddChildren(Context context, XElement element, ViewGroup parent, Package package)
        {
            foreach (var child in element.Elements())
            {
                if (child.Name.LocalName == "include" && package.Layout(package.ResolveId(child.Attribute("layout")?.Value) ?? -1) is XElement inc && inc.Name.LocalName == "merge")
                {
                    AddChildren(context, inc, parent, package);
                    continue;
                }
                var view = Create(context, child, package);
                if (view.Parent is ViewGroup old)
                {
                    old.RemoveView(view);
                }
                parent.AddView(view, view.LayoutParameters ?? new ViewGroup.LayoutParams(ViewGroup.LayoutParams.WrapContent, ViewGroup.LayoutParams.WrapContent));
            }
        }

        // A tag names an Android widget (Android.Widget, Android.Views, Android.Webkit) or a view class by its full name.
        static Type ViewType(string name)
        {
            lock (types)
            {
                if (types.TryGetValue(name, out var known))
                {
                    return known;
                }
                var candidates = name.Contains('.')
                    ? new[] { name }
                    : new[] { "Android.Widget." + name, "Android.Views." + name, "Android.Webkit." + name };
                var assemblies = AppDomain.CurrentDomain.GetAssemblies().Where(a => !a.IsDynamic).ToList();
                foreach (var candidate in candidates)
                {
                    var type = assemblies.Select(a => a.GetType(candidate, false)).FirstOrDefault(t => t != null)
                        ?? assemblies.Select(a => a.GetType(candidate, false, true)).FirstOrDefault(t => t != null);
                    if (type != null)
                    {
                        return types[name] = type;
                    }
                }
                throw new InflateException("Binary XML file: Error inflating class " + name + ": class not found");
            }
        }
    }
}

namespace Android.Views
{
    public class InflateException : Java.Lang.Exception
    {
        public InflateException(string message) : base(message)
        {
        }

        public InflateException(string message, System.Exception inner) : base(message + (inner == null ? "" : "\n" + inner))
        {
        }
    }
}

namespace Java.Lang
{
    public class IllegalStateException : Exception
    {
        public IllegalStateException(string message) : base(message)
        {
        }
    }

    public class IllegalArgumentException : Exception
    {
        public IllegalArgumentException(string message) : base(message)
        {
        }
    }
}
