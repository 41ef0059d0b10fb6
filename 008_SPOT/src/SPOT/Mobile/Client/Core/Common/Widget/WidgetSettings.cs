/*
 * Holds widget configuration: login details, API system values and the look of three buttons. It
 * converts to and from JSON with Newtonsoft.Json. ToString and FromString use the same settings:
 * null properties are left out when writing, and unknown JSON members are skipped when reading.
 */
using Newtonsoft.Json;

namespace SPOT.Mobile.Client.Core.Common.Widget
{
    public class WidgetSettings 
    {
        public const string Key = "WidgetSettings";
        
        public WidgetLoginSettings Login { get; set; }
        public WidgetViewSettings View { get; set; }
        public WidgetSystemSettings System { get; set; }

        /// <summary>
        /// Writes the whole object graph, so an unset Login, View or System is simply absent from
        /// the output.
        /// </summary>
        public override string ToString()
        {
            return JsonConvert.SerializeObject(this, new JsonSerializerSettings()
            {
                MissingMemberHandling = MissingMemberHandling.Ignore,
                NullValueHandling = NullValueHandling.Ignore,
            });
        }

        /// <summary>
        /// A null or empty string returns null rather than throwing; malformed JSON still makes
        /// JsonConvert throw.
        /// </summary>
        public static WidgetSettings FromString(string json)
        {
            WidgetSettings obj = null;
            if (!string.IsNullOrEmpty(json))
            {
                obj = JsonConvert.DeserializeObject<WidgetSettings>(json, new JsonSerializerSettings()
                {
                    MissingMemberHandling = MissingMemberHandling.Ignore,
                    NullValueHandling = NullValueHandling.Ignore,
                });
            }

            return obj;
        }

        public class WidgetLoginSettings
        {
            public string EmailAddress { get; set; }
            public string Password { get; set; }
            public string AuthProvider { get; set; }
            public string AuthToken { get; set; }

            /// <summary>
            /// True only when both email and password are non-empty; either one alone gives false.
            /// </summary>
            public bool HasCredentials()
            {
                return (!string.IsNullOrEmpty(EmailAddress) && !string.IsNullOrEmpty(Password));
            }

            /// <summary>
            /// Both provider and token must be non-empty, so a token without a provider counts as
            /// missing.
            /// </summary>
            public bool HasAuthToken()
            {
                return (!string.IsNullOrEmpty(AuthProvider) && !string.IsNullOrEmpty(AuthToken));
            }
        }

        public class WidgetSystemSettings
        {
            public string ApiUrl { get; set; }
            public string SecurityId { get; set; }
            public string AccountKey { get; set; }
        }

        public class WidgetViewSettings
        {
            public WidgetButtonSettings PickupRequestButton { get; set; }
            public WidgetButtonSettings LockerDropOffButton { get; set; }
            public WidgetButtonSettings OnMyWayButton { get; set; }
        }

        public class WidgetButtonSettings
        {
            public string Title { get; set; }
            /// <summary>
            /// The colors are nullable so an unset one is omitted from JSON. FontSize, BorderWidth
            /// and Enabled are value types and are always written, with defaults of 0 and false.
            /// </summary>
            public int? TitleColor { get; set; }
            public string ImageBase64 { get; set; }
            public int? ImageColor { get; set; }
            public string FontName { get; set; }
            public float FontSize { get; set; }
            public int? BackColor { get; set; }
            public int? BorderColor { get; set; }
            public float BorderWidth { get; set; }
            public bool Enabled { get; set; }
        }
    }
}
