using System.Net;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// Makes the web requests of the app's API clients.
    /// </summary>
    public class HttpWebRequestFactory : IHttpWebRequestFactory
    {
        public HttpWebRequest Create(string url)
        {
            return (HttpWebRequest)WebRequest.Create(url);
        }
    }
}
