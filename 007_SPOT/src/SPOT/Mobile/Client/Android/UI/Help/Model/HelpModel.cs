/*
 * Carries the help screen's store array, with the customer's store first when present.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.Help.Model
{
    public class HelpModel
    {
        public GetStoreListReturnObjectItem[] Stores { get; set; }
    }
}
