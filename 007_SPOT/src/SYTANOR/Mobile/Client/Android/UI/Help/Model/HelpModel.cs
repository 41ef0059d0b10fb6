using SYTANOR.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SYTANOR.Mobile.Client.Android.UI.Help.Model
{
    public class HelpModel
    {
        public GetStoreListReturnObjectItem[] Stores { get; set; }
    }
}
