using System.Linq;

namespace SPOT.Mobile.Client.Core.Common.Extensions
{
    /// <summary>
    /// String helpers of the customer screens (007). A null string reads as empty.
    /// </summary>
    public static class StringExtensions
    {
        public static string ValueOrEmpty(this string value) => SPOT.AppFramework.Extensions.ValueOrEmpty(value);

        public static string NumericOnly(this string value) => new string((value ?? string.Empty).Where(char.IsDigit).ToArray());

        public static string RemoveChars(this string value, params char[] chars) => new string((value ?? string.Empty).Where(c => !chars.Contains(c)).ToArray());
    }
}
