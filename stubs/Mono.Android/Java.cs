// Stand-in for Mono.Android's Java.Lang, Java.IO, Java.Util, Java.Interop and Org.Json types: plain .NET objects in place of Java peers.
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Runtime;

namespace Java.Lang
{
    public class Object : IDisposable, IJavaObject
    {
        bool disposed;

        public Object()
        {
        }

        // Xamarin's constructor for a peer that Java made; there is no Java side here.
        public Object(IntPtr handle, JniHandleOwnership transfer)
        {
        }

        // A peer handle: non-zero while the object lives, zero once disposed.
        public IntPtr Handle => disposed ? IntPtr.Zero : new IntPtr(1);

        // The Java class is no data of the object: serializers leave it out.
        [System.Runtime.Serialization.IgnoreDataMember]
        public Class Class => Class.FromType(GetType());

        public void Dispose()
        {
            Dispose(true);
            disposed = true;
        }

        protected virtual void Dispose(bool disposing)
        {
        }

        public static implicit operator Object(string value) => value == null ? null : new String(value);
        public static implicit operator Object(int value) => new Integer(value);
        public static implicit operator Object(bool value) => new Boolean(value);
        public static explicit operator string(Object value) => value?.ToString();
    }

    // A Java enum as Xamarin binds it: a class with one instance a value.
    public abstract class Enum : Object
    {
        readonly string name;

        protected Enum(string name)
        {
            this.name = name;
        }

        public override string ToString() => name;
    }

    public interface ICharSequence : IJavaObject
    {
    }

    public class String : Object, ICharSequence
    {
        readonly string value;

        public String(string value)
        {
            this.value = value;
        }

        public override string ToString() => value;
        public override bool Equals(object obj) => obj is String other && other.value == value;
        public override int GetHashCode() => value.GetHashCode();
    }

    public class Integer : Object
    {
        public Integer(int value)
        {
            Value = value;
        }

        public int Value { get; }
        public override string ToString() => Value.ToString();
        public override bool Equals(object obj) => obj is Integer other && other.Value == Value;
        public override int GetHashCode() => Value;
    }

    public class Boolean : Object
    {
        public Boolean(bool value)
        {
            Value = value;
        }

        public bool Value { get; }
        public override string ToString() => Value ? "true" : "false";
    }

    public class Class : Object
    {
        Class(Type type)
        {
            Type = type;
        }

        public Type Type { get; }
        public string Name => Type.FullName;

        public static Class FromType(Type type) => new Class(type);

        // A field the class itself declares (a stand-in class has the .NET fields it has, not the Android class's).
        public Java.Lang.Reflect.Field GetDeclaredField(string name) =>
            Type.GetField(name, System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.DeclaredOnly) is System.Reflection.FieldInfo field
                ? new Java.Lang.Reflect.Field(field)
                : throw new NoSuchFieldException(name);
    }

    public interface IRunnable : IJavaObject
    {
        void Run();
    }

    public class Throwable : System.Exception
    {
        public Throwable()
        {
        }

        public Throwable(string message) : base(message)
        {
        }
    }

    public class NoSuchFieldException : ReflectiveOperationException
    {
        public NoSuchFieldException(string message) : base(message)
        {
        }
    }

    public class ReflectiveOperationException : Exception
    {
        public ReflectiveOperationException(string message) : base(message)
        {
        }
    }

    public class Exception : Throwable
    {
        public Exception()
        {
        }

        public Exception(string message) : base(message)
        {
        }
    }
}

namespace Java.Lang.Reflect
{
    // Reflection over a stand-in object's fields (the .NET fields of the same name).
    public class Field : Java.Lang.Object
    {
        readonly System.Reflection.FieldInfo field;

        internal Field(System.Reflection.FieldInfo field)
        {
            this.field = field;
        }

        public bool Accessible { get; set; }
        public Java.Lang.Object Get(Java.Lang.Object target) => field.GetValue(target) as Java.Lang.Object;
        public void Set(Java.Lang.Object target, Java.Lang.Object value) => field.SetValue(target, value);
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

        public File(File parent, string child) : this(System.IO.Path.Combine(parent.Path, child))
        {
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

    // The device's locale: this machine's current culture.
    public class Locale : Java.Lang.Object
    {
        readonly System.Globalization.CultureInfo culture;

        public Locale(string language, string country = "")
        {
            culture = new System.Globalization.CultureInfo(country == "" ? language : language + "-" + country);
        }

        Locale(System.Globalization.CultureInfo culture)
        {
            this.culture = culture;
        }

        public static Locale Default => new Locale(System.Globalization.CultureInfo.CurrentCulture);

        public string Language => culture.TwoLetterISOLanguageName;
        public string Country => culture.Name.Contains("-") ? new System.Globalization.RegionInfo(culture.Name).TwoLetterISORegionName : "";
        public string ISO3Country => culture.Name.Contains("-") ? new System.Globalization.RegionInfo(culture.Name).ThreeLetterISORegionName : "";
        public override string ToString() => culture.Name.Replace('-', '_');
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

    // Exposes a method to Java (a layout's android:onClick, a JavaScript bridge): nothing to generate here.
    [AttributeUsage(AttributeTargets.Method | AttributeTargets.Constructor)]
    public sealed class ExportAttribute : Attribute
    {
    }

    public static class JavaObjectExtensions
    {
        // A cast between peers is a .NET cast here.
        public static T JavaCast<T>(this IJavaObject instance) where T : class, IJavaObject => (T)instance;
    }
}

namespace Org.Json
{
    // A JSON object as Facebook's graph API hands it over.
    public class JSONObject : Java.Lang.Object
    {
        readonly System.Text.Json.Nodes.JsonObject json;

        public JSONObject(string json)
        {
            this.json = System.Text.Json.Nodes.JsonNode.Parse(json).AsObject();
        }

        public string GetString(string name) => json[name]?.ToString() ?? throw new JSONException("No value for " + name);
        public string OptString(string name) => json[name]?.ToString() ?? "";
        public string OptString(string name, string fallback) => json[name]?.ToString() ?? fallback;
        public override string ToString() => json.ToJsonString();
    }

    public class JSONException : Java.Lang.Exception
    {
        public JSONException(string message) : base(message)
        {
        }
    }
}
