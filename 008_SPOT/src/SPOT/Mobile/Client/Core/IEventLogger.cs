using System;
using SPOT.Mobile.Client.Core.Services;

namespace SPOT.Mobile.Client.Core
{
    /// <summary>
    /// Analytics sink that the platform hands to VELRENIAApp.InitializeEventLogger; event names are in EventNames.
    /// </summary>
    public interface IEventLogger
    {
        void NotifyRequest(string request);
        void NotifyEvent(string name, params Tuple<string, string>[] parameters);
        void NotifyLogin(CustomerService customerService, string method);
        void NotifyLogout();
    }
}
