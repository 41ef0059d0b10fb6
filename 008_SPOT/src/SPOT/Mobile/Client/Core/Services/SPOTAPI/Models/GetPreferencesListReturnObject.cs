/*
 * Models the preferences list response as a list of name, description and value entries. Value is
 * a string whatever the preference holds, and nothing here parses it.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetPreferencesListReturnObject : System.Collections.Generic.List<GetPreferencesListReturnObjectItem>, ISPOTAPIReturnObject
    {
    }
    public class GetPreferencesListReturnObjectItem
    {
        public string Name { get; set; }

        public string Description { get; set; }

        public string Value { get; set; }

        public bool IsDefault { get; set; }
    };
}
