// Stand-in for the Android Support Library v4 (Xamarin.Android.Support.v4: Compat, Core UI, Fragment) in its old
// Android.Support.* namespaces: support fragments run by the device's fragment engine as the framework's are, the
// fragment activity, fragment pager adapters, permission, context and notification compat, and fingerprint compat
// (the reader is the person's: they enrol a fingerprint on the device and touch the sensor through its requests).
using System;
using System.Linq;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Views;
using AndroidDevice;

namespace Android.Support.V4.App
{
    using View = Android.Views.View;

    // Support fragments, moved through their lifecycle by their manager's engine like Android.App.Fragment.
    public class Fragment : Java.Lang.Object, IFragment
    {
        FragmentRecord IFragment.Record { get; } = new FragmentRecord();
        FragmentRecord Record => ((IFragment)this).Record;

        public FragmentActivity Activity => Record.Engine?.Activity as FragmentActivity;
        public Context Context => Record.Engine?.Activity;
        public Bundle Arguments { get; set; }
        public View View => Record.View;
        public string Tag => Record.Tag;
        public bool IsAdded => Record.Engine != null && !Record.Removing;
        public virtual bool UserVisibleHint { get; set; } = true;
        public Fragment TargetFragment { get; private set; }
        public int TargetRequestCode { get; private set; }
        public FragmentManager FragmentManager => Record.Engine == null ? null : new FragmentManager(Record.Engine);
        public FragmentManager ChildFragmentManager => new FragmentManager(Record.ChildEngine(this));

        public void SetTargetFragment(Fragment fragment, int requestCode)
        {
            TargetFragment = fragment;
            TargetRequestCode = requestCode;
        }

        // A pager adapter tells its pages whether theirs is the page shown.
        public virtual void SetMenuVisibility(bool menuVisible)
        {
        }

        public virtual void OnAttach(Context context)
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

        public virtual void OnActivityResult(int requestCode, int resultCode, Intent data)
        {
        }

        public virtual void OnHiddenChanged(bool hidden)
        {
        }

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
        void IFragment.ActivityResult(int requestCode, Result resultCode, Intent data) => OnActivityResult(requestCode, (int)resultCode, data);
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
        public Fragment FindFragmentByTag(string tag) => engine.FindByTag(tag) as Fragment;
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

    // An activity that hosts support fragments: its support fragment manager runs on the activity's own engine for them.
    public class FragmentActivity : Activity
    {
        FragmentManager supportFragmentManager;
        Android.Arch.Lifecycle.Lifecycle lifecycle;

        public FragmentManager SupportFragmentManager => supportFragmentManager ??= new FragmentManager(Engine(typeof(Fragment)));
        public Android.Arch.Lifecycle.Lifecycle Lifecycle => lifecycle ??= new Android.Arch.Lifecycle.ActivityLifecycle(this);
    }

    // A pager's pages as fragments: the fragment of each page, from GetItem, is added to the pager through the manager.
    public abstract class FragmentPagerAdapter : Android.Support.V4.View.PagerAdapter
    {
        readonly FragmentPages pages;

        protected FragmentPagerAdapter(FragmentManager fm)
        {
            pages = new FragmentPages(fm.Engine, (fragment, shown) =>
            {
                ((Fragment)fragment).SetMenuVisibility(shown);
                ((Fragment)fragment).UserVisibleHint = shown;
            });
        }

        public abstract Fragment GetItem(int position);
        public virtual long GetItemId(int position) => position;

        public override Java.Lang.Object InstantiateItem(ViewGroup container, int position) => (Fragment)pages.Instantiate(container, GetItemId(position), () => GetItem(position));
        public override void DestroyItem(ViewGroup container, int position, Java.Lang.Object @object) => pages.Destroy((IFragment)@object);
        public override void SetPrimaryItem(ViewGroup container, int position, Java.Lang.Object @object) => pages.SetPrimary(@object as IFragment);
        public override void FinishUpdate(ViewGroup container) => pages.Finish();
        public override bool IsViewFromObject(View view, Java.Lang.Object @object) => ((IFragment)@object).Record.View == view;
    }

    // The fragment pages of a pager (support v4 and v13): tagged by pager and item id, added when a page enters the
    // pager's window and removed when it leaves (the engine has no detach: GetItem makes the page again), committed
    // at once when the pager finishes its update; the primary page is told it is the one shown.
    internal sealed class FragmentPages
    {
        readonly FragmentEngine engine;
        readonly Action<IFragment, bool> setShown;
        FragmentTransactionCore transaction;
        IFragment primary;

        public FragmentPages(FragmentEngine engine, Action<IFragment, bool> setShown)
        {
            this.engine = engine;
            this.setShown = setShown;
        }

        public IFragment Instantiate(ViewGroup container, long itemId, Func<IFragment> getItem)
        {
            transaction ??= new FragmentTransactionCore(engine);
            var name = "android:switcher:" + container.Id + ":" + itemId;
            var fragment = engine.FindByTag(name);
            if (fragment == null)
            {
                fragment = getItem();
                transaction.Add(container.Id, fragment, name);
            }
            if (fragment != primary)
            {
                setShown(fragment, false);
            }
            return fragment;
        }

        public void Destroy(IFragment fragment)
        {
            transaction ??= new FragmentTransactionCore(engine);
            transaction.Remove(fragment);
            if (fragment == primary)
            {
                primary = null;
            }
        }

        public void SetPrimary(IFragment fragment)
        {
            if (fragment == primary)
            {
                return;
            }
            if (primary != null)
            {
                setShown(primary, false);
            }
            if (fragment != null)
            {
                setShown(fragment, true);
            }
            primary = fragment;
        }

        public void Finish()
        {
            transaction?.CommitNow();
            transaction = null;
        }
    }

    public static class ActivityCompat
    {
        // The stand-in device grants every permission: the activity hears of it after the current message.
        public static void RequestPermissions(Activity activity, string[] permissions, int requestCode) => activity.RequestPermissions(permissions, requestCode);
    }

    public static class NotificationCompat
    {
        // Builds the framework's notification from the same fields.
        public class Builder : Java.Lang.Object
        {
            readonly Notification.Builder builder;

            public Builder(Context context, string channelId)
            {
                builder = new Notification.Builder(context, channelId);
            }

            public Builder SetSmallIcon(int icon) { builder.SetSmallIcon(icon); return this; }
            public Builder SetContentTitle(string title) { builder.SetContentTitle(title); return this; }
            public Builder SetContentText(string text) { builder.SetContentText(text); return this; }
            public Builder SetAutoCancel(bool autoCancel) { builder.SetAutoCancel(autoCancel); return this; }
            public Builder SetContentIntent(PendingIntent intent) { builder.SetContentIntent(intent); return this; }
            public Notification Build() => builder.Build();
        }
    }

    // Posts to the device's notification shade through the framework's notification manager.
    public sealed class NotificationManagerCompat : Java.Lang.Object
    {
        readonly Context context;

        NotificationManagerCompat(Context context)
        {
            this.context = context;
        }

        public static NotificationManagerCompat From(Context context) => new NotificationManagerCompat(context);

        public void Notify(int id, Notification notification) => ((NotificationManager)context.GetSystemService(Context.NotificationService)).Notify(id, notification);
    }
}

namespace Android.Support.V4.Content
{
    public static class ContextCompat
    {
        public static Permission CheckSelfPermission(Context context, string permission) => context.CheckSelfPermission(permission);
        public static Android.Graphics.Drawables.Drawable GetDrawable(Context context, int id) => context.GetDrawable(id);
    }
}

namespace Android.Support.V4.OS
{
    public sealed class CancellationSignal : Java.Lang.Object
    {
        internal event Action Canceled;

        public bool IsCanceled { get; private set; }

        public void Cancel()
        {
            if (!IsCanceled)
            {
                IsCanceled = true;
                Canceled?.Invoke();
            }
        }
    }
}

namespace Android.Support.V4.Hardware.Fingerprint
{
    using Android.Support.V4.OS;

    // The fingerprint reader: present on the stand-in device; it holds a fingerprint when the person has enrolled one
    // (Device.FingerprintEnrolled), and each touch is the person's answer to the device's "finger" request.
    public sealed class FingerprintManagerCompat : Java.Lang.Object
    {
        const int FingerprintErrorCanceled = 5;

        FingerprintManagerCompat()
        {
        }

        public static FingerprintManagerCompat From(Context context) => new FingerprintManagerCompat();

        public bool IsHardwareDetected => true;
        public bool HasEnrolledFingerprints => Device.Current?.FingerprintEnrolled == true;

        // Listens until a touch matches an enrolled fingerprint, the person gives up (cancel) or the app cancels;
        // each touch that does not match is a failed attempt and the sensor goes on listening.
        public void Authenticate(CryptoObject crypto, int flags, CancellationSignal cancel, AuthenticationCallback callback, Handler handler)
        {
            var device = Device.Current;
            if (device == null || cancel?.IsCanceled == true)
            {
                return;
            }
            if (cancel != null)
            {
                cancel.Canceled += () => device.CancelRequests("finger");
            }
            Listen(device, crypto, cancel, callback);
        }

        static void Listen(Device device, CryptoObject crypto, CancellationSignal cancel, AuthenticationCallback callback) =>
            device.Request("finger", "Touch the fingerprint sensor (finger ok | finger fail)").ContinueWith(touch => Looper.MainLooper.Post(() =>
            {
                if (cancel?.IsCanceled == true)
                {
                    return;
                }
                if (touch.Result == null)
                {
                    callback.OnAuthenticationError(FingerprintErrorCanceled, new Java.Lang.String("Fingerprint operation canceled."));
                }
                else if (touch.Result == "ok" && device.FingerprintEnrolled)
                {
                    callback.OnAuthenticationSucceeded(new AuthenticationResult(crypto));
                }
                else
                {
                    callback.OnAuthenticationFailed();
                    Listen(device, crypto, cancel, callback);
                }
            }));

        // The stand-in device has no keystore to bind keys to a fingerprint: callers pass no crypto object, as Android allows.
        public sealed class CryptoObject : Java.Lang.Object
        {
            CryptoObject()
            {
            }
        }

        public sealed class AuthenticationResult : Java.Lang.Object
        {
            internal AuthenticationResult(CryptoObject crypto)
            {
                CryptoObject = crypto;
            }

            public CryptoObject CryptoObject { get; }
        }

        public abstract class AuthenticationCallback : Java.Lang.Object
        {
            public virtual void OnAuthenticationSucceeded(AuthenticationResult result)
            {
            }

            public virtual void OnAuthenticationFailed()
            {
            }

            public virtual void OnAuthenticationError(int errMsgId, Java.Lang.ICharSequence errString)
            {
            }
        }
    }
}

// 007 names these namespaces in using lines and calls nothing in them.
namespace Android.Support.V4.Widget
{
    internal static class NamedOnly
    {
    }
}

namespace Android.Support.Annotation
{
    internal static class NamedOnly
    {
    }
}
