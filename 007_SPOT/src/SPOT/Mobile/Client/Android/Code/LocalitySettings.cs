using System.Threading.Tasks;
using SPOT.Mobile.Client.Core.Common.Enums;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// Loads the store's locality settings (names, language, masks...) into the app's settings.
    /// </summary>
    public static class LocalitySettings
    {
        public static Task Init(CachePolicy cachePolicy = CachePolicy.OnlyActualData)
        {
            var app = AndroidApp.VELRENIAApp;
            return app.Services.Locality.GetLocalitySettings(app.InitializeLocalitySettings, cachePolicy);
        }
    }
}
