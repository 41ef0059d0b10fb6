/*
 * Plain data holder for a named, described preference and its list of string values.
 */
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.UI.Profile.Models
{
    public class PreferenceModel
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public List<string> Values { get; set; }
    }
}
