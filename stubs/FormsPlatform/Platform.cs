// Stand-in for a device platform's Forms host (Forms.Init, LoadApplication, and the lifecycle calls its page renderers make): no device here.
using System.Collections.Generic;
using Xamarin.Forms;
using Xamarin.Forms.Internals;

namespace FormsPlatform
{
    public static class Platform
    {
        static readonly HashSet<Page> Shown = new HashSet<Page>();
        static readonly HashSet<Page> Watched = new HashSet<Page>();

        public static void Init()
        {
            Device.PlatformServices = new PlatformServices();
            Device.SetIdiom(TargetIdiom.Phone);
            // Forms' own services (the XAML resource loader among them) are registered from the loaded assemblies, as a platform's Forms.Init does.
            System.Reflection.Assembly.Load("Xamarin.Forms.Xaml");
            Registrar.RegisterAll(new System.Type[0]);
            DependencyService.Register<ISystemResourcesProvider, SystemResourcesProvider>();
        }

        /// <summary>Shows the application's main page, whatever it becomes, and starts the application.</summary>
        public static void LoadApplication(Application application)
        {
            application.PropertyChanging += (s, e) =>
            {
                if (e.PropertyName == nameof(Application.MainPage))
                    Hide(application.MainPage);
            };
            application.PropertyChanged += (s, e) =>
            {
                if (e.PropertyName == nameof(Application.MainPage))
                    Show(application.MainPage);
            };
            application.SendStart();
            Show(application.MainPage);
        }

        /// <summary>The page is on screen, with the pages it shows (a flyout's menu and detail, a navigation page's top page).</summary>
        static void Show(Page page)
        {
            lock (Shown)
            {
                if (page == null || !Shown.Add(page))
                    return;
                Watch(page);
            }
            page.SendAppearing();
            foreach (var child in Children(page))
                Show(child);
        }

        static void Hide(Page page)
        {
            lock (Shown)
            {
                if (page == null || !Shown.Remove(page))
                    return;
            }
            foreach (var child in Children(page))
                Hide(child);
            page.SendDisappearing();
        }

        static IEnumerable<Page> Children(Page page)
        {
            if (page is FlyoutPage flyoutPage)
            {
                yield return flyoutPage.Flyout;
                yield return flyoutPage.Detail;
            }
            else if (page is NavigationPage navigationPage)
                yield return navigationPage.CurrentPage;
        }

        static void Watch(Page page)
        {
            if (!(page is FlyoutPage || page is NavigationPage) || !Watched.Add(page))
                return;
            page.PropertyChanging += (s, e) =>
            {
                if (Shown.Contains(page))
                    Hide(Child(page, e.PropertyName));
            };
            page.PropertyChanged += (s, e) =>
            {
                if (Shown.Contains(page))
                    Show(Child(page, e.PropertyName));
            };
        }

        static Page Child(Page page, string propertyName)
        {
            switch (propertyName)
            {
                case nameof(FlyoutPage.Flyout): return (page as FlyoutPage)?.Flyout;
                case nameof(FlyoutPage.Detail): return (page as FlyoutPage)?.Detail;
                case nameof(NavigationPage.CurrentPage): return (page as NavigationPage)?.CurrentPage;
                default: return null;
            }
        }
    }
}
