// Stand-in for Mono.Android's Java.Lang, Java.IO, Java.Util and Java.Interop types: plain .NET objects in place of Java peers.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Java.Lang
{
    public class Object : IDisposable
    {
        bool disposed;

        // A peer handle: non-zero while the object lives, zero once disposed.
        public IntPtr Handle => disposed ? IntPtr.Zero : new IntPtr(1);

        public void Dispose()
        {
            Dispose(true);
            disposed = true;
        }

        protected virtual void Dispose(bool disposing)
        {
        }
    }
}

namespace Java.IO
{
    public class File : Java.Lang.Object
    {
        public File(string path)
        {
            Path = path;
        }

        public string Path { get; }
        public string AbsolutePath => System.IO.Path.GetFullPath(Path);
        public string Name => System.IO.Path.GetFileName(Path);

        public bool Exists() => System.IO.File.Exists(Path) || System.IO.Directory.Exists(Path);

        public bool Mkdirs()
        {
            if (Exists())
            {
                return false;
            }
            System.IO.Directory.CreateDirectory(Path);
            return true;
        }

        public bool CreateNewFile()
        {
            if (Exists())
            {
                return false;
            }
            System.IO.File.WriteAllBytes(Path, new byte[0]);
            return true;
        }

        public File[] ListFiles() => System.IO.Directory.Exists(Path)
            ? System.IO.Directory.GetFileSystemEntries(Path).Select(p => new File(p)).ToArray()
            : null;
    }
}

namespace Java.Util
{
    public class Date : Java.Lang.Object
    {
        public Date(long time)
        {
            Time = time;
        }

        // Milliseconds since 1970-01-01 UTC.
        public long Time { get; set; }
    }
}

namespace Java.Interop
{
    public static class TypeManager
    {
        static readonly Dictionary<string, Converter<string, Type>> packages = new Dictionary<string, Converter<string, Type>>();

        public static void RegisterPackages(string[] packages, Converter<string, Type>[] lookups)
        {
            lock (TypeManager.packages)
            {
                for (int i = 0; i < packages.Length; i++)
                {
                    TypeManager.packages[packages[i]] = lookups[i];
                }
            }
        }

        // Each mapping reads "java/class/Name:Managed.Type.Name".
        public static string LookupTypeMapping(string[] mappings, string javaType)
        {
            var prefix = javaType + ":";
            return mappings.FirstOrDefault(m => m.StartsWith(prefix, StringComparison.Ordinal))?.Substring(prefix.Length);
        }
    }
}
