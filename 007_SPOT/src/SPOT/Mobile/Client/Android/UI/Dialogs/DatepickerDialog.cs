using System;
using Android.App;
using Android.Content;

namespace SPOT.Mobile.Client.Android.UI.Dialogs
{
    /// <summary>
    /// Asks for a date with Android's date picker; the callback gets the date the person sets.
    /// </summary>
    public static class DatepickerDialog
    {
        public static void ShowDatePicker(Context context, DateTime date, Action<DateTime> callback)
        {
            if (date == default(DateTime))
            {
                date = DateTime.Today;
            }

            // The picker counts months from 0.
            new DatePickerDialog(context, (sender, args) => callback?.Invoke(args.Date), date.Year, date.Month - 1, date.Day).Show();
        }
    }
}
