using System;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI
{
    /// <summary>
    /// The SPOT API answered Failed, or with no data.
    /// </summary>
    public class SPOTAPIException : Exception
    {
        public SPOTAPIException(string message) : base(message) { }

        public string MessageDetails { get; set; }
        public string MessageHtml { get; set; }
    }

    /// <summary>
    /// The SPOT API could not be reached.
    /// </summary>
    public class SPOTAPINetworkConnectException : SPOTAPIException
    {
        public SPOTAPINetworkConnectException() : base("Unable to connect to the server.") { }
    }

    /// <summary>
    /// The SPOT API refused the login.
    /// </summary>
    public class SPOTAPILoginException : SPOTAPIException
    {
        public SPOTAPILoginException() : base("Login Failed") { }
    }
}
