using System;

namespace SPOT.Mobile.Client.Core.Services.Clearent
{
    public class ClearentAPIException : Exception
    {
        public ClearentAPIException(string message) : base(message) { }

        public ClearentAPIException(string message, Exception innerException) : base(message, innerException) { }
    }
}
