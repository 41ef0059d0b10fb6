/*
 * Defines string constants for analytics event names, their parameter keys and user property keys,
 * so that callers share the same names when logging events.
 */
namespace SPOT.Mobile.Client.Core.Services
{
    public class EventNames
    {
        public const string LOGIN_EVENT = "login_event";
        public const string SIGNUP_EVENT = "signup_event";
        public const string PROFILE_EVENT = "profile_event";
        public const string ON_MY_WAY_EVENT = "on_my_way_event";
        public const string PICKUP_REQUEST_EVENT = "pickup_request_event";
        public const string LOCKER_DROP_EVENT = "locker_drop_event";
        public const string COUPON_EVENT = "coupon_event";
        public const string REFERRAL_EVENT = "referal_event";
        public const string GIFTCARD_EVENT = "giftcard_event";
        public const string HELP_EVENT = "help_event";
        public const string API_REQUEST_EVENT = "request_event";

        /// <summary>
        /// Parameter keys attached to an event, nested so that callers write
        /// EventNames.Params.Method and EventNames.Params.Value.
        /// </summary>
        public class Params
        {
            public const string Method = "method";
            public const string Value = "value";
        }
    }

    /// <summary>
    /// Keys for properties set on the user rather than on a single event.
    /// </summary>
    public class UserProperties
    {
        public const string DEVICE_TYPE = "device_property";
        public const string NAME_PROPERTY = "name_property";
        public const string KEY_PROPERTY = "key_property";
    }
}
