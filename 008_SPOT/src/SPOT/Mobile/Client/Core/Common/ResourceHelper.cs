/*
 * Reads a named embedded resource from this class's own assembly into a byte array, returning null
 * when no resource has that name.
 */
using System;
using System.Reflection;


namespace SPOT.Mobile.Client.Core.Common
{
    public class ResourceHelper
    {

        public static Byte[] ExtractResource(String filename)
        {
            using (var resFilestream = typeof(ResourceHelper).GetTypeInfo().Assembly.GetManifestResourceStream(filename))
            {
                if (resFilestream == null) return null;
                var ba = new byte[resFilestream.Length];
                resFilestream.Read(ba, 0, ba.Length);
                return ba;
            }
        }

    }
}
