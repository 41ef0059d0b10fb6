/*
 * Persists a single SignUpModel as JSON in a private shared-preferences file. SetModel clears the
 * file before writing, so it only ever holds the latest model under one key. GetModel returns a
 * new empty model when nothing is stored, and Clear empties the file.
 */
using Android.App;
using Android.Content;
using Java.Lang;
using Newtonsoft.Json;
using Android.Preferences;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    public class SignUpSharedPreference : Object
    {
        private readonly ISharedPreferences _sharedPrefs;
        private const string Key = "signup_shared_preference";
        private const string Filekey = "signup_model";

        public SignUpSharedPreference(Context context)
        {
            _sharedPrefs = Application.Context.GetSharedPreferences(Filekey, FileCreationMode.Private);
        }

        public void SetModel(SignUpModel model)
        {
            var editor = _sharedPrefs.Edit();
            editor.Clear();
            editor.PutString(Key, JsonConvert.SerializeObject(model));
            // Commit writes the change synchronously before returning.
            editor.Commit();
        }

        public SignUpModel GetModel()
        {
            var modelString = _sharedPrefs.GetString(Key, string.Empty);
            if (!string.IsNullOrWhiteSpace(modelString))
            {
                return JsonConvert.DeserializeObject<SignUpModel>(modelString);
            }

            return new SignUpModel();
        }

        public void Clear()
        {
            _sharedPrefs.Edit().Clear().Commit();
        }
    }
}
