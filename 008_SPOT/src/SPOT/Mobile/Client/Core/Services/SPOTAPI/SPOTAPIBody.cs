/*
 * Holds the envelope for a SPOT API request. Request type and user agent are fixed at
 * construction. Account, security and session identifiers and the payload are set afterwards.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI
{
    public class SPOTAPIBody
    {
        public SPOTAPIBody(string requestType, string userAgent)
        {
            RequestType = requestType;
            UserAgent = userAgent;
        }

        public string RequestType { get; private set; }

        public string UserAgent { get; private set; }

        public string AccountKey { get; set; }

        public string SecurityID { get; set; }

        public string SessionID { get; set; }

        /// <summary>
        /// Typed as object, so any payload shape can be attached.
        /// </summary>
        public object Body { get; set; }
    }
}
