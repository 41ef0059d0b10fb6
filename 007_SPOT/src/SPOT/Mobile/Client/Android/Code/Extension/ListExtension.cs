/*
 * Wraps a .NET list or sequence in a JavaList for Android APIs; the IList overload is chosen for
 * lists.
 */
using System.Collections.Generic;
using Android.Runtime;

namespace SPOT.Mobile.Client.Android.Code.Extension
{
    public static class ListExtension
    {
        public static JavaList<T> ToJavaList<T>(this IList<T> list)
        {
            return new JavaList<T>(list);
        }

        public static JavaList<T> ToJavaList<T>(this IEnumerable<T> list)
        {
            return new JavaList<T>(list);
        }
    }
}
