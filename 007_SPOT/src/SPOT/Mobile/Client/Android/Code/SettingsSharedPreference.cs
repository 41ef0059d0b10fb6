/*
 * Stores one settings object as JSON under a single key in the app's private shared-preferences
 * file "app_preferences", and reads it back. SetModel serialises it with Json.NET and GetModel
 * deserialises it. ResetModel removes only that key, while Clear wipes every entry in the file.
 */
using System;
using Android.Content;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Java.Lang;

namespace SPOT.Mobile.Client.Android.Code
{
    public class SettingsSharedPreference :Java.Lang.Object
    {
        private readonly ISharedPreferences _sharedPrefs;
        private const string Key = "settings_shared_preference";
        private const string FileKey = "app_preferences";

        public SettingsSharedPreference(Context context)
        {
            // Private mode keeps the file to this app; the handle is fetched once and reused by
            // every call.
            _sharedPrefs = context.GetSharedPreferences(FileKey, FileCreationMode.Private);
        }

        public void ResetModel()
        {
            // Commit writes to storage on the calling thread before it returns.
            _sharedPrefs.Edit().Remove(Key).Commit();
        }

        public void SetModel(GetSettingsReturnObject model)
        {
            _sharedPrefs.Edit().PutString(Key, JsonConvert.SerializeObject(model)).Commit();
        }

        public void Clear()
        {
            _sharedPrefs.Edit().Clear().Commit();
        }

        public GetSettingsReturnObject GetModel()
        {
            var json = _sharedPrefs.GetString(Key, string.Empty);
            // A missing or whitespace-only value gives null without any attempt to deserialise it.
            return string.IsNullOrWhiteSpace(json)
                ? null
                : JsonConvert.DeserializeObject<GetSettingsReturnObject>(json);
        }
    }
}
