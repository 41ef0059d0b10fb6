/*
 * Keeps small string key-value data, the device id and a JSON-serialized license, in one
 * process-wide ConcurrentDictionary. That dictionary is filled once from Android shared
 * preferences or, when those are empty and storage permissions are known to be granted, from a
 * JSON file in a Documents folder. Each save writes the whole dictionary back to shared
 * preferences and, with permissions, to that file if it exists. Permissions are checked only in
 * RetrieveLicense and SaveLicense and only on API 28 or lower, and the first GetShare call fixes
 * where data is loaded from, so the order of calls decides whether the file is ever read.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Android;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using AndroidX.Core.Content;
using Newtonsoft.Json;
using SPOT.App.Core;
using static SPOT.App.Core.APITChannel;

namespace SPOT.App.Android.Handlers
{
    public class LicenseBackupHandler : ILicenseBackupHandler
    {
        //This class relies on the SDK 23 (Marshmallow or Mallow67) usage of Preferences AND can save the file to disk if "READ EXTERNAL STORAGE" permission has been granted.
        public const string ShareName = "spotappshare";
        public const string LicenceInfoKey = "LicenseInfo";
        /// <summary>
        /// Becomes true once the first load attempt ends, by any path; after that GetShare returns
        /// the cache and never reloads.
        /// </summary>
        private static bool _loaded = false;
        /// <summary>
        /// True only after external storage read and write permissions were both found granted on
        /// API 28 or lower; it gates every file access.
        /// </summary>
        private static bool _permissions = false;
        /// <summary>
        /// Held for the whole of GetShare and around the file write in SaveShare.
        /// </summary>
        private static object _shareSync = new object();
        /// <summary>
        /// Process-wide cache shared by all instances; SaveShare writes it back to storage.
        /// </summary>
        private static ConcurrentDictionary<string, string> cachedPreferences = new ConcurrentDictionary<string, string>();
        private Activity _context;
        /// <summary>
        /// True selects the public Documents folder; false selects the Documents folder inside the
        /// app's own external files directory.
        /// </summary>
        public static bool UseExternalStorage {get;set;}

        public string RetrieveDeviceId()
        {
            //The Device ID was being stored with the MSP UI Preferences (key, value) which
            //it ended up stepping on. Switch to ShareName
            var share = LicenseBackupHandler.GetShare();
            // Returns an empty string, not null, when no device id is stored.
            if (share.ContainsKey(SPOTApp.DeviceIdKey))
            {
                return share[SPOTApp.DeviceIdKey];
            }
            return string.Empty;
        }

        public void SaveDeviceId(string deviceId)
        {
            //The Device ID was being stored with the MSP UI Preferences (key, value) which
            //it ended up stepping on. Switch to ShareName
            var share = LicenseBackupHandler.GetShare();
            // A null or empty id deletes the stored entry instead of saving it.
            if(!String.IsNullOrEmpty(deviceId))
            {
                // ReturnValueStub makes an existing value get replaced by the new one.
                share.AddOrUpdate(SPOTApp.DeviceIdKey, deviceId, ReturnValueStub);
                LicenseBackupHandler.SaveShare();
            }
            else
            {
                string val;
                share.TryRemove(SPOTApp.DeviceIdKey, out val);
                LicenseBackupHandler.SaveShare();
            }
        }

        public LicenseBackupHandler(Activity context)
        {
            _context = context;
            if ((int)global::Android.OS.Build.VERSION.SdkInt <= 28)
            {
                //API 28 and below read from the public external storage location
                UseExternalStorage = true;
            }   
        }

        private static Java.IO.File GetShareDir()
        {
            if (UseExternalStorage)
            {
                // Builds the path of the Documents folder at the root of external storage and
                // creates the folder when it is missing.
                var dir = new Java.IO.File(System.IO.Path.Combine(global::Android.OS.Environment.ExternalStorageDirectory.Path, global::Android.OS.Environment.DirectoryDocuments)); //hard code the path, the Environment.ExternalStorageDirectory returns multiple directories now.
                if (!dir.Exists())
                {
                    dir.Mkdirs();
                }
                return dir;
            }
            else
            {
                // App-specific Documents folder under the app's external files directory, created
                // when it is missing.
                var dir = global::Android.App.Application.Context.GetExternalFilesDir(global::Android.OS.Environment.DirectoryDocuments);
                if (!dir.Exists())
                {
                    dir.Mkdirs();
                }
                return dir;
            }
        }

        public static ConcurrentDictionary<string, string> GetShare()
        {
            lock (_shareSync)
            {
                if (!_loaded)
                {
                    //Attempt to load the existing prefences first.
                    var prefs = global::Android.App.Application.Context.GetSharedPreferences(ShareName, FileCreationMode.Private);
                    // Shared preferences take priority: when they hold any entry, the file is not
                    // consulted at all.
                    if (prefs.All.Any())
                    {
                        //We have preferences that were saved. add them.
                        foreach (var pref in prefs.All)
                        {
                            // ToString stores each preference value as a string, whatever type it
                            // was saved with.
                            cachedPreferences.AddOrUpdate(pref.Key, pref.Value.ToString(), (key, newValue) => { return pref.Value.ToString(); });
                        }
                        _loaded = true;
                        return cachedPreferences;
                    }
                    else if (_permissions)
                    {
                        //Check for an existing file in the share directory.
                        using (var dir = GetShareDir())
                        {
                            if (dir != null && dir.Exists())
                            {
                                // Looks for a file named exactly ShareName directly inside the
                                // folder.
                                var searchResults = dir.ListFiles().FirstOrDefault(file => file.Name == ShareName);
                                if (searchResults != null && searchResults.Exists())
                                {
                                    using (var file = searchResults)
                                    using (StreamReader reader = new StreamReader(searchResults.AbsolutePath, true))
                                    {
                                        var content = reader.ReadToEnd();
                                        // The file holds a flat JSON object of string keys and
                                        // values; content that deserializes to null leaves the
                                        // cache as it was.
                                        var pref = JsonConvert.DeserializeObject<Dictionary<string, string>>(content);
                                        if (pref != null)
                                        {
                                            // Replaces the cache with a new dictionary built from
                                            // the file; this happens only during the first load,
                                            // before any caller has received the cache.
                                            cachedPreferences = new ConcurrentDictionary<string, string>(pref);
                                        }
                                    }
                                    _loaded = true;
                                    return cachedPreferences;
                                }
                                else
                                {
                                    // With no file yet, an empty JSON object is written, so later
                                    // SaveShare calls, which write only to an existing file, have
                                    // a target.
                                    searchResults = new Java.IO.File(System.IO.Path.Combine(dir.Path, ShareName));
                                    searchResults.CreateNewFile();
                                    var content = JsonConvert.SerializeObject(new Dictionary<string, string>());
                                    using (var file = searchResults)
                                    using (StreamWriter writer = new StreamWriter(searchResults.AbsolutePath))
                                    {
                                        writer.Write(content); 
                                        writer.Flush();
                                    }
                                    _loaded = true;
                                    return cachedPreferences;
                                }
                            }
                        }//end using disposable field.
                        // Reached when the folder is missing; loading still counts as done and the
                        // cache stays empty.
                        _loaded = true;
                        return cachedPreferences;
                    }//end this.permissions

                    // With empty preferences and no permissions, the cache starts empty.
                    _loaded = true;
                    return cachedPreferences;
                }
                return cachedPreferences;
            }
            
        }

        public static void SaveShare()
        {
            var prefs = global::Android.App.Application.Context.GetSharedPreferences(ShareName, FileCreationMode.Private);
            var edit = prefs.Edit();
            // Preference keys that are no longer in the cache are deleted, so removals such as a
            // cleared device id reach storage.
            foreach (var key in prefs.All.Keys.Where(k => !cachedPreferences.ContainsKey(k)))
            {
                edit.Remove(key);
            }
            foreach(var pref in cachedPreferences)
            {
                //check for existence
                if(prefs.Contains(pref.Key))
                {
                    //check for a changed value
                    if (prefs.GetString(pref.Key, String.Empty) != pref.Value)
                    {
                        // Only changed values are written; keys whose stored value already matches
                        // are left alone in the editor.
                        edit.PutString(pref.Key, pref.Value);
                    }
                }
                else
                {
                    //key does not exist, add it.
                    edit.PutString(pref.Key, pref.Value);
                }
                //Update the cache item
                cachedPreferences.AddOrUpdate(pref.Key, (key) => { return pref.Value; }, (key, oldValue) => { return pref.Value; });
            }
            // Commit writes the preferences synchronously before the file step runs.
            edit.Commit();

            if (_permissions)
            {
                //Get the ShareDir & check for an existing file.
                using (var dir = GetShareDir())
                {
                    if (dir != null && dir.Exists())
                    {
                        using (var file = new Java.IO.File(System.IO.Path.Combine(dir.Path, ShareName)))
                        {
                            // The file is written only if it already exists; GetShare creates it
                            // during the first load when permissions are granted.
                            if (file.Exists())
                            {
                                //Just write the values to the file system.
                                var content = JsonConvert.SerializeObject(cachedPreferences);
                                lock (_shareSync)
                                {
                                    using (StreamWriter writer = new StreamWriter(file.AbsolutePath))
                                    {
                                        writer.Write(content);
                                        writer.Flush();
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Update callback for AddOrUpdate that drops the old value and keeps the new one.
        /// </summary>
        private string ReturnValueStub(string key, string newValue)
        {
            return newValue;
        }

        public LicenseInfo RetrieveLicense()
        {
            // The permission check runs before GetShare so a first load can read the file; once
            // the flag is true it is not checked again.
            if (!_permissions && (int)global::Android.OS.Build.VERSION.SdkInt <= 28)
            {
                _permissions = (_context.CheckSelfPermission(Manifest.Permission.ReadExternalStorage) == global::Android.Content.PM.Permission.Granted)
                        && (_context.CheckSelfPermission(Manifest.Permission.WriteExternalStorage) == global::Android.Content.PM.Permission.Granted);
            }
            var share = LicenseBackupHandler.GetShare();
            if (share.ContainsKey(LicenceInfoKey))
            {
                // The stored entry is the license as JSON; null is returned when no license is
                // stored.
                return JsonConvert.DeserializeObject<LicenseInfo>(share[LicenceInfoKey]);
            }
            return null;
        }

        public void SaveLicense(LicenseInfo license)
        {
            if (!_permissions && (int)global::Android.OS.Build.VERSION.SdkInt <= 28)
            {
                _permissions = (_context.CheckSelfPermission(Manifest.Permission.ReadExternalStorage) == global::Android.Content.PM.Permission.Granted)
                       && (_context.CheckSelfPermission(Manifest.Permission.WriteExternalStorage) == global::Android.Content.PM.Permission.Granted);
            }
            var share = LicenseBackupHandler.GetShare();
            string data;
            // A null license deletes the stored license instead of saving it.
            if (license != null)
            {
                data = JsonConvert.SerializeObject(license);
                share.AddOrUpdate(LicenceInfoKey, data, ReturnValueStub);
                LicenseBackupHandler.SaveShare();
            }
            else
            {
                string val;
                share.TryRemove(LicenceInfoKey, out val);
                LicenseBackupHandler.SaveShare();
            }
            
        }
    }
}
