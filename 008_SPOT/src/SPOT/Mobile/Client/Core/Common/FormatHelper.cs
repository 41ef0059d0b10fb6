/*
 * Small conversion helpers: metres/miles scaling, lenient text-to-boolean parsing layered as
 * StringToBoolean over TryStringToBoolean, and rewriting date and time pattern letters into .NET
 * custom-format case.
 */
using System;
using System.Linq;

namespace SPOT.Mobile.Client.Core.Common
{

    public static class FormatHelper
    {

        public static double MetersToMiles(double meters)
        {
            // 0.000621371 is about 1/1609.344, so 1609.344 metres gives roughly 1.0 mile.
            return meters * 0.000621371;
        }

        public static double MilesToMeters(double miles)
        {
            return miles * 1609.344;
        }

        public static bool StringToBoolean(string str)
        {
            return StringToBoolean(str, false);
        }

        public static bool StringToBoolean(string str, bool defaultValue)
        {
            if (TryStringToBoolean(str, out bool value))
            {
                return value;
            }

            return defaultValue;
        }

        /// <summary>
        /// The return value says whether the text was recognised, and value holds the result. "0",
        /// "off" and "no" give false, and "1", "on" and "yes" give true, all case-insensitively.
        /// Anything else falls to bool.TryParse ("True", "false"). Null, empty or unknown text
        /// returns false with value false.
        /// </summary>
        public static bool TryStringToBoolean(string str, out bool value)
        {
            string[] negativeValues = { "0", "off", "no" };
            string[] affirmativeValues = { "1", "on", "yes" };

            value = false;

            if (String.IsNullOrEmpty(str))
            {
                return false;
            }

            if (negativeValues.Contains(str, StringComparer.OrdinalIgnoreCase))
            {
                return true;
            }

            if (affirmativeValues.Contains(str, StringComparer.OrdinalIgnoreCase))
            {
                value = true;
                return true;
            }

            if (bool.TryParse(str, out bool boolValue))
            {
                value = boolValue;
                return true;
            }

            return false;

        }

        /// <summary>
        /// "DD/mm/YYYY" becomes "dd/MM/yyyy"; a null string throws on Trim.
        /// </summary>
        public static String StringToDateFormat(String str)
        {
            return str.Trim().Replace("D", "d").Replace("m", "M").Replace("Y", "y");
        }

        public static String StringToTimeFormat(String str)
        {
            // "HH:MM:SS TT" becomes "hh:mm:ss tt", so hours use the 12-hour specifier.
            return str.Trim().Replace("H", "h").Replace("M", "m").Replace("S", "s").Replace("T", "t");
        }
    }
}
