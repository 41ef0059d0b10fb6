// Stand-in for the Android Architecture Components' lifecycle (Xamarin.Android.Arch.Lifecycle.Common): where an
// activity stands in its lifecycle, read from the device's record of it.
using AndroidDevice;

namespace Android.Arch.Lifecycle
{
    public abstract class Lifecycle : Java.Lang.Object
    {
        public abstract State CurrentState { get; }

        public sealed class State : Java.Lang.Object
        {
            readonly string name;

            State(string name)
            {
                this.name = name;
            }

            public static State Destroyed { get; } = new State("DESTROYED");
            public static State Initialized { get; } = new State("INITIALIZED");
            public static State Created { get; } = new State("CREATED");
            public static State Started { get; } = new State("STARTED");
            public static State Resumed { get; } = new State("RESUMED");

            public override string ToString() => name;
        }
    }

    // An activity's lifecycle as Android reports it: paused is still started, stopped is back to created.
    internal sealed class ActivityLifecycle : Lifecycle
    {
        readonly Android.App.Activity activity;

        public ActivityLifecycle(Android.App.Activity activity)
        {
            this.activity = activity;
        }

        public override State CurrentState => activity.State switch
        {
            ActivityState.Initialized => State.Initialized,
            ActivityState.Created or ActivityState.Stopped => State.Created,
            ActivityState.Started or ActivityState.Paused => State.Started,
            ActivityState.Resumed => State.Resumed,
            _ => State.Destroyed
        };
    }
}
