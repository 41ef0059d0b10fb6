// Stand-in for SQLiteNetExtensions (not served): the *WithChildren calls SPOT.Mobile.Client.Core makes, with TextBlob properties kept as JSON.
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Newtonsoft.Json;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SQLiteNetExtensions.Extensions
{
    public static class ReadOperations
    {
        public static List<T> GetAllWithChildren<T>(this SQLiteConnection conn) where T : new()
        {
            var items = conn.Table<T>().ToList();
            foreach (var item in items)
            {
                TextBlobs.Read(item);
            }
            return items;
        }

        public static T GetWithChildren<T>(this SQLiteConnection conn, object pk) where T : new()
        {
            var item = conn.Find<T>(pk);
            if (item != null)
            {
                TextBlobs.Read(item);
            }
            return item;
        }
    }

    public static class WriteOperations
    {
        public static void InsertOrReplaceWithChildren(this SQLiteConnection conn, object element)
        {
            TextBlobs.Write(element);
            conn.InsertOrReplace(element);
        }
    }

    static class TextBlobs
    {
        static IEnumerable<(PropertyInfo Value, PropertyInfo Text)> Blobs(object element)
        {
            var type = element.GetType();
            return type.GetRuntimeProperties()
                .Select(p => (p, p.GetCustomAttribute<TextBlobAttribute>()))
                .Where(x => x.Item2 != null)
                .Select(x => (x.p, type.GetRuntimeProperty(x.Item2.TextProperty)));
        }

        public static void Write(object element)
        {
            foreach (var (value, text) in Blobs(element))
            {
                var v = value.GetValue(element);
                text.SetValue(element, v == null ? null : JsonConvert.SerializeObject(v));
            }
        }

        public static void Read(object element)
        {
            foreach (var (value, text) in Blobs(element))
            {
                var json = text.GetValue(element) as string;
                value.SetValue(element, json == null ? null : JsonConvert.DeserializeObject(json, value.PropertyType));
            }
        }
    }
}
