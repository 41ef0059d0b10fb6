// Stand-in for Mono.Android's Android.Animation animators and the Android.Views.Animations interpolators: an animator
// runs to its end at once (nothing is drawn): its target gets the last value when it starts, and it ends on the next
// message of the UI thread unless it is cancelled first.
using System;
using System.Reflection;
using Android.OS;
using Android.Runtime;

namespace Android.Animation
{
    public interface ITimeInterpolator : IJavaObject
    {
    }

    public abstract class Animator : Java.Lang.Object
    {
        public event EventHandler AnimationEnd;

        public abstract void Start();
        public abstract void Cancel();

        protected void OnAnimationEnd() => AnimationEnd?.Invoke(this, EventArgs.Empty);
    }

    public class ValueAnimator : Animator
    {
        int[] intValues = new int[0];
        int run;
        bool running;

        public long Duration { get; private set; } = 300;
        public ITimeInterpolator Interpolator { get; private set; }

        public void SetIntValues(params int[] values) => intValues = values ?? new int[0];
        public virtual ValueAnimator SetDuration(long duration)
        {
            Duration = duration;
            return this;
        }

        public void SetInterpolator(ITimeInterpolator value) => Interpolator = value;

        public override void Start()
        {
            var thisRun = ++run;
            running = true;
            if (intValues.Length > 0)
            {
                Animate(intValues[intValues.Length - 1]);
            }
            Looper.MainLooper.Post(() =>
            {
                if (running && run == thisRun)
                {
                    running = false;
                    OnAnimationEnd();
                }
            });
        }

        // A running animator that is cancelled ends where it is.
        public override void Cancel()
        {
            if (running)
            {
                running = false;
                OnAnimationEnd();
            }
        }

        private protected virtual void Animate(int value)
        {
        }
    }

    // Animates a property of its target: "progress" is the target's Progress (or its SetProgress method).
    public sealed class ObjectAnimator : ValueAnimator
    {
        Java.Lang.Object target;
        string propertyName;

        public static ObjectAnimator OfInt(Java.Lang.Object target, string propertyName, params int[] values)
        {
            var animator = new ObjectAnimator { target = target, propertyName = propertyName };
            animator.SetIntValues(values);
            return animator;
        }

        private protected override void Animate(int value)
        {
            var name = char.ToUpperInvariant(propertyName[0]) + propertyName.Substring(1);
            var property = target.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance);
            if (property != null && property.CanWrite && property.PropertyType == typeof(int))
            {
                property.SetValue(target, value);
            }
            else if (target.GetType().GetMethod("Set" + name, new[] { typeof(int) }) is MethodInfo setter)
            {
                setter.Invoke(target, new object[] { value });
            }
            else
            {
                // As on Android, a target without the setter is logged and left alone.
                Android.Util.Log.Error("PropertyValuesHolder", "Method set" + name + "() with type int not found on target class " + target.GetType().FullName);
            }
        }
    }
}

namespace Android.Views.Animations
{
    public class DecelerateInterpolator : Java.Lang.Object, IInterpolator
    {
        public DecelerateInterpolator(float factor)
        {
            Factor = factor;
        }

        public float Factor { get; }
    }

    public class AccelerateInterpolator : Java.Lang.Object, IInterpolator
    {
        public AccelerateInterpolator(float factor)
        {
            Factor = factor;
        }

        public float Factor { get; }
    }
}
