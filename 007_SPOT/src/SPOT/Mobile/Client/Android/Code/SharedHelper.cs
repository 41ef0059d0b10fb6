using Android.Content;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// Small flags of the app kept in its preferences: the profile changed since the menu read it, the locker instructions
    /// still shown, the drop-off return alert turned off, and when the settings were last loaded (Unix seconds).
    /// </summary>
    public static class SharedHelper
    {
        private const string FileKey = "shared_helper";
        private const string CustomerProfileWasChangedKey = "customer_profile_was_changed";
        private const string ShowLockerInstructionsKey = "show_locker_instructions";
        private const string DisabledDropOffReturnAlertKey = "disabled_drop_off_return_alert";
        private const string SettingsTimestampKey = "settings_timestamp";

        private static ISharedPreferences Preferences(Context context)
        {
            return context.GetSharedPreferences(FileKey, FileCreationMode.Private);
        }

        public static bool IsCustomerProfileWasChanged(this Context context)
        {
            return Preferences(context).GetBoolean(CustomerProfileWasChangedKey, false);
        }

        public static void IsCustomerProfileWasChanged(this Context context, bool value)
        {
            Preferences(context).Edit().PutBoolean(CustomerProfileWasChangedKey, value).Commit();
        }

        public static bool IsShowLockerInstructions(this Context context)
        {
            return Preferences(context).GetBoolean(ShowLockerInstructionsKey, true);
        }

        public static void SetShowLockerInstructions(this Context context, bool value)
        {
            Preferences(context).Edit().PutBoolean(ShowLockerInstructionsKey, value).Commit();
        }

        public static void SetDisabledDropOffReturnAlert(this Context context, bool value)
        {
            Preferences(context).Edit().PutBoolean(DisabledDropOffReturnAlertKey, value).Commit();
        }

        public static long GetSettingsTimestampKey(this Context context)
        {
            return Preferences(context).GetLong(SettingsTimestampKey, 0);
        }

        public static void SetSettingsTimestampKey(this Context context, long value)
        {
            Preferences(context).Edit().PutLong(SettingsTimestampKey, value).Commit();
        }
    }
}
