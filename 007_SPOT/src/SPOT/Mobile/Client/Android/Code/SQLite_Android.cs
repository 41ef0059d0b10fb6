/*
 * Opens a SQLite connection to database.sqlite3 in the Personal folder; each call returns a new
 * connection.
 */
using System;
using Android.Runtime;
using SPOT.Mobile.Client.AppFramework;
using SQLite;

namespace SPOT.Mobile.Client.Android.Code
{
    [global::Android.Runtime.Preserve(AllMembers = true)]
    public class SQLite_Android : ISQLiteConnectionProvider
    {
        public SQLiteConnection GetConnection()
        {
            var path = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "database.sqlite3");

            return new SQLiteConnection(path);
        }
    }
}
