// Stand-in for Xamarin.Forms' Android platform start-up: Forms.Init, FormsAppCompatActivity and the renderer registrations, on the Forms platform stand-in (stubs/FormsPlatform).
using System;
using Android.Content;
using Android.OS;
using AndroidX.AppCompat.App;
using Xamarin.Forms.Internals;

namespace Xamarin.Forms
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class ExportRendererAttribute : HandlerAttribute
    {
        public ExportRendererAttribute(Type handler, Type target) : base(handler, target)
        {
        }
    }
}

namespace Xamarin.Forms.Platform.Android
{
    public static class Forms
    {
        public static void Init(Context activity, Bundle bundle)
        {
            FormsPlatform.Platform.Init();
            Registrar.RegisterAll(new[] { typeof(ExportRendererAttribute) });
        }
    }

    // The application starts with the activity, sleeps when it pauses and resumes with it.
    public class FormsAppCompatActivity : AppCompatActivity
    {
        Application application;
        bool started;
        bool sleeping;

        protected void LoadApplication(Application application)
        {
            this.application = application ?? throw new ArgumentNullException(nameof(application));
        }

        protected override void OnStart()
        {
            base.OnStart();
            if (!started && application != null)
            {
                started = true;
                FormsPlatform.Platform.LoadApplication(application);
            }
        }

        protected override void OnResume()
        {
            base.OnResume();
            if (sleeping)
            {
                sleeping = false;
                application.SendResume();
            }
        }

        protected override void OnPause()
        {
            base.OnPause();
            if (application != null)
            {
                sleeping = true;
                application.SendSleep();
            }
        }
    }

    public static class Platform
    {
        // The renderer registered for the element's type (or its nearest base), attached to the element.
        public static IVisualElementRenderer CreateRendererWithContext(VisualElement element, Context context)
        {
            var renderer = Registrar.Registered.GetHandlerForObject<IVisualElementRenderer>(element, context);
            renderer?.SetElement(element);
            return renderer;
        }
    }
}
