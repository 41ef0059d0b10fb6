/*
 * Starts the app by initializing the shared SPOTApp services, then registering handlers, storing
 * the start time in the app database and showing the login page. On sleep, it logs off through the
 * API. Initialization is awaited first, so the later SPOTApp calls run after it finishes.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Xamarin.Forms.PlatformConfiguration.AndroidSpecific;
using SPOT.App.Core;
using SPOT.App.Views.LoginPage;
using SPOT.App.ViewModels;

namespace SPOT.App
{
    public partial class App : Xamarin.Forms.Application
    {
        public App()
        {
            InitializeComponent();
        }

        protected override async void OnStart()
        {
            await SPOTApp.InitializeAsync();


            // Pan shifts the window when the Android soft keyboard opens, rather than resizing the
            // layout.
            Xamarin.Forms.Application.Current.On<Xamarin.Forms.PlatformConfiguration.Android>()
                .UseWindowSoftInputModeAdjust(Xamarin.Forms.PlatformConfiguration.AndroidSpecific.WindowSoftInputModeAdjust.Pan);

            try
            {
                var time = string.Format("{0}", DateTime.Now);
                
                SPOTApp.RegisterAppHandlers(new AppHandlers());
                await SPOTApp.DB.SetValueAsync("LastRunDate", time);
                System.Diagnostics.Debug.WriteLine(SPOTApp.DB.GetValue("LastRunDate"));

                MainPage = new LoginPage(true); //Página de Login completa
            }
            catch (Exception ex)
            {
                // A failure in registration, the database write or page creation is shown with its
                // message and stack trace, not rethrown.
                await Xamarin.Forms.Application.Current.MainPage.DisplayAlert("Application Error", "An error has occured during initialization\r\n" + ex.Message + "\r\n" + ex.StackTrace, "Close App");
            }

            // Runs whether or not the startup steps above failed.
            SPOTApp.Diagnostics.TrackEvent("OnStart");

        }

        protected override async void OnSleep()
        {
            base.OnSleep();

            // Any error from the logoff is swallowed, so sleeping continues silently.
            try
            {
                //Logoff To Avoid Sessions Not Completed
                await SPOTApp.APIT.Logoff();
            }
            catch { }
        }

        
    }
}
