using System;
using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core;

namespace SPOT.Mobile.Client.Android
{
    class AndroidApp
    {
        public static VELRENIAApp VELRENIAApp;

        public static AppSettings Settings
        {
            get
            {
                return (AppSettings)VELRENIAApp?.Settings;
            }
        }

        public async static System.Threading.Tasks.Task<bool> GetApp()
        {
            if (VELRENIAApp == null)
            {
                //Construct a platform handler for the current platform.
                var platformHandler = new AppPlatformHandler();

                //Load the app for the current platform.
                var getApp = await AppFramework.App.GetAppAsync<VELRENIAApp>(platformHandler);
                if (getApp.Status != SPOT.AppFramework.ResultStatus.Success)
                {
                    //Log this error.
                    platformHandler.GetLogger().Error("Could not load app - " + getApp.StatusDetail +  " - " + getApp.Exception?.Message + " - " + getApp.Exception?.StackTrace);
                    return false;
                }

                //Store the app. From here on out, use the VELRENIA App property.
                VELRENIAApp = getApp.Result;
                // A start from the widget, its job or a push logs events as a start from the launcher does.
                VELRENIAApp.InitializeEventLogger(new Code.EventLogger(global::Android.App.Application.Context));
            }

            return true;
        }
    }
}
