/*
 * Builds user-facing error text. For a SPOTAPIException it appends the cleaned MessageDetails
 * after a blank line; for any other exception it returns Message alone.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Common
{
    public static class ExceptionHelper
    {

        public static String GetMessage(Exception exception)
        {

            if (exception is SPOTAPIException)
            {
                var details = (exception as SPOTAPIException).MessageDetails;
                if (!String.IsNullOrEmpty(details))
                {
                    // Everything from "TimeStamp" onward is cut, then a leading "Error:" (six
                    // characters) is removed.
                    var errorPos = details.IndexOf(@"TimeStamp");
                    if (errorPos != -1)
                    {
                        details = details.Substring(0, errorPos);
                    }
                    if (details.IndexOf(@"Error:") == 0)
                    {
                        details = details.Substring(6);
                    }
                    // Removes the literal characters backslash-r-backslash-n written as text, not
                    // real line breaks.
                    details = details.Replace("\\r\\n", String.Empty);
                    details = details.Trim();
                }
                // Null or empty details leave Message followed by two bare newlines.
                return $"{exception.Message}\n\n{details}";
            }

            return exception.Message;
        }
    }
}
