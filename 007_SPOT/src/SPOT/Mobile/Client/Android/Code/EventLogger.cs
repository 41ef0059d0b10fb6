using System;
using System.Linq;
using Android.Content;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Services;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// The app's analytics events, written to the device log.
    /// </summary>
    public class EventLogger : IEventLogger
    {
        private const string Tag = "EventLogger";

        // The device log needs no context.
        public EventLogger(Context context)
        {
        }

        public void NotifyEvent(string name, params Tuple<string, string>[] parameters)
        {
            global::Android.Util.Log.Info(Tag, name + string.Concat(parameters.Select(p => " " + p.Item1 + "=" + p.Item2)));
        }

        public void NotifyLogin(CustomerService customerService, string method)
        {
            NotifyEvent(EventNames.LOGIN_EVENT, new Tuple<string, string>(EventNames.Params.Method, method),
                new Tuple<string, string>("customer", customerService.GetCustomerID()));
        }

        public void NotifyLogout()
        {
            NotifyEvent(EventNames.LOGIN_EVENT, new Tuple<string, string>(EventNames.Params.Value, "LOGOUT"));
        }

        public void NotifyRequest(string request)
        {
            NotifyEvent(EventNames.API_REQUEST_EVENT, new Tuple<string, string>(EventNames.Params.Value, request));
        }
    }
}
