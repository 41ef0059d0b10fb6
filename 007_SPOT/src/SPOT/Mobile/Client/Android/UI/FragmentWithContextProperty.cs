/*
 * Base fragment that gives subclasses static shortcuts to the app object and settings held by
 * AndroidApp, and exposes its host activity as a Context.
 */
using System.IO;
using Android.App;
using Android.OS;
using Android.Graphics.Drawables;
using Android.Graphics;
using AppFragment = Android.App.Fragment;
using Android.Views;
using Stream = System.IO.Stream;
using Path = System.IO.Path;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.AppFramework;
using Android.Content;
using SPOT.Mobile.Client.Core;

namespace SPOT.Mobile.Client.Android.UI
{
    public class FragmentWithContextProperty : AppFragment
    {
        protected static VELRENIAApp VELRENIAApp => AndroidApp.VELRENIAApp;
        protected static AppFramework.AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Returns the host activity, so it is null while the fragment is not attached.
        /// </summary>
        public Context Context => base.Activity;
    }
}
