using System.Collections.Generic;
using SPOT.Mobile.Client.Core.UI.Profile.Models;

namespace SPOT.Mobile.Client.Android.UI.Profile.Model
{
    public class ProfileContainerModel
    {
        public bool IsLoadedData { get; set; }
        public ProfileModel Data { get; set; }
        public string DataJson { get; set; }
        public List<PreferenceModel> PreferenceModels { get; set; } = new List<PreferenceModel>();
    }
}
