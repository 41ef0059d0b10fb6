/*
 * Builds the popup that lists a store's weekly opening hours and, when holidays are given, its
 * holiday schedule. CreateDialog first expands each holiday range into one entry per calendar day.
 * It then inflates the popup layout, wires the optional buttons, styles the headers from app
 * settings and attaches two adapters. HoursAdapter renders one row per StoreHours entry and shows
 * a weekday as closed when it falls on one of those holiday days in the current week.
 * HolidayAdapter renders the expanded holidays in start-date order, one row per day, using the
 * same row layout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.OS;
using Android.Views;
using Android.Widget;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Content;
using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.Common;

namespace SPOT.Mobile.Client.Android.UI.Stores
{
    internal class StoresHoursDialog
    {
	    #region Load settings
		/// <summary>
		/// Reads AndroidApp.Settings on every access rather than caching a copy.
		/// </summary>
		private static AppSettings Settings { get { return AndroidApp.Settings; } }
        #endregion Load settings

        /// <summary>
        /// Returns the dialog without showing it. When holidayList is null, the holiday section is
        /// left untouched and no weekday is marked as a holiday. Each button is set up only when
        /// its args are given.
        /// </summary>
        public static Dialog CreateDialog(
            List<StoreHours> items,
            List<HolidayScheduleEntry> holidayList,
            Context context,
            string titleText,
            string subtitleText = "",
            DialogHelper.DialogHelperButtonArgs positivebuttonArgs = null,
            DialogHelper.DialogHelperButtonArgs negativeButtonArgs = null)
        {
            List<HolidayScheduleEntry> fullholidayList = new List<HolidayScheduleEntry>();
            if (holidayList != null)
            {
                // Sorting before expansion puts the expanded days in start order, which is the
                // order HolidayAdapter shows them in; overlapping ranges each still add their own
                // entries, so a day can appear more than once.
                holidayList = holidayList.OrderBy(e => e.StartDate).ToList();

                foreach (HolidayScheduleEntry holiday in holidayList)
                {
                    DateTime dt = holiday.StartDate.Date;
                    // Walks the range one day at a time on time-stripped dates: a holiday spanning
                    // three days becomes three single-day entries, and one whose end is before its
                    // start adds none.
                    while (dt <= holiday.EndDate.Date)
                    {
                        HolidayScheduleEntry h = new HolidayScheduleEntry() {Name = holiday.Name, StartDate = dt, EndDate =  dt ,DisableProduction = holiday.DisableProduction};
                        fullholidayList.Add(h);
                        dt = dt.AddDays(1);
                    }
                }
            }
            // Uses a translucent, title-less theme and the stores_hours_popup layout; every
            // FindViewById lookup below depends on the ids in that layout.
            Dialog dialog = new Dialog(context, global::Android.Resource.Style.ThemeTranslucentNoTitleBar);
            dialog.RequestWindowFeature((int)WindowFeatures.NoTitle);
            dialog.SetContentView(Resource.Layout.stores_hours_popup);

            TextView btnPositive = (TextView)dialog.FindViewById(Resource.Id.txtNegativeButton);
            TextView btnNegative = (TextView)dialog.FindViewById(Resource.Id.txtPositiveButton);
            if (positivebuttonArgs != null)
            {
                btnPositive.Visibility = ViewStates.Visible;
                ResourceHelpers.SetFrameworkButtonAttributes(btnPositive, Settings.Views.General.ButtonAppearance.ButtonFont, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
                btnPositive.SetText(positivebuttonArgs.Text, TextView.BufferType.Normal);
                // The handler receives the dialog as both of its arguments; nothing here dismisses
                // the dialog, so closing is left to the callback.
                btnPositive.Click += (a, b) =>
                {
                    positivebuttonArgs.OnClick(dialog, dialog);
                };
            }

            if (negativeButtonArgs != null)
            {
                btnNegative.Visibility = ViewStates.Visible;
                // Styled with the same primary button appearance settings as the other button.
                ResourceHelpers.SetFrameworkButtonAttributes(btnNegative, Settings.Views.General.ButtonAppearance.ButtonFont, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
                btnNegative.SetText(negativeButtonArgs.Text, TextView.BufferType.Normal);
                btnNegative.Click += (a, b) =>
                {
                    negativeButtonArgs.OnClick(dialog, dialog);
                };
            }

			// Set title and message
			TextView txtTitle = (TextView)dialog.FindViewById(Resource.Id.txtTitle);
			// The title text is cleared here and set from titleText further down, after the hours
			// adapter is attached.
			ResourceHelpers.SetFrameworkLabelAttributes(txtTitle, string.Empty, Settings.Views.General.AlertAppearance.AlertTitleFont, Settings.Views.Stores.StoreHoursPopupTitleColor);
			TextView txtMessage = (TextView)dialog.FindViewById(Resource.Id.txtMessage);
			ResourceHelpers.SetFrameworkLabelAttributes(txtMessage, string.Empty, Settings.Views.General.AlertAppearance.AlertMessageFont, Settings.Views.General.AlertAppearance.AlertMessageColor);
            // With the default empty subtitle, the message line is set to Gone and takes no space
            // in the layout.
            txtMessage.Visibility = subtitleText.IsNotEmpty() ? ViewStates.Visible : ViewStates.Gone;
            txtMessage.Text = subtitleText;

            LinearLayout hoursHeaderLayout = dialog.FindViewById<LinearLayout>(Resource.Id.hoursheader);
            hoursHeaderLayout.SetBackgroundColor(new Color(Settings.Views.Stores.StoreHoursHeaderBackgroundColor.Value));
            // Column captions for day, open and close; the close column reuses the
            // StoreHoursClosedTitle setting as its caption.
            ResourceHelpers.SetFrameworkLabelAttributes(dialog.FindViewById<TextView>(Resource.Id.hoursheaderday), Settings.Views.Stores.StoreHoursDayHeader.Value, Settings.Views.General.ViewSubtitleFont,  Settings.Views.Stores.StoreHoursHeaderForegroundColor);
            ResourceHelpers.SetFrameworkLabelAttributes(dialog.FindViewById<TextView>(Resource.Id.hoursheaderopen), Settings.Views.Stores.StoreHoursOpenHeader.Value, Settings.Views.General.ViewSubtitleFont, Settings.Views.Stores.StoreHoursHeaderForegroundColor);
            ResourceHelpers.SetFrameworkLabelAttributes(dialog.FindViewById<TextView>(Resource.Id.hoursheaderclose), Settings.Views.Stores.StoreHoursClosedTitle.Value, Settings.Views.General.ViewSubtitleFont, Settings.Views.Stores.StoreHoursHeaderForegroundColor);
            ListView HoursList = dialog.FindViewById<ListView>(Resource.Id.hourslist);

            // The adapter receives the expanded per-day list, so its holiday check compares single
            // days rather than whole ranges.
            var adapter = new HoursAdapter(context, items, fullholidayList);
            HoursList.Adapter = adapter;
            
            txtTitle.Text = titleText;

            // The holiday section is made visible and filled only when the expansion produced at
            // least one day; otherwise it stays as the layout defines it.
            if (fullholidayList.Count > 0)
            {
                // Holidays
                var HolidayParentLayout = dialog.FindViewById<LinearLayout>(Resource.Id.holidayLL);
                var lstHoliday = dialog.FindViewById<ListView>(Resource.Id.txtHoliday);
                var txtScheduleTitle = dialog.FindViewById<TextView>(Resource.Id.txtScheduleTitle);
                var txtDate = dialog.FindViewById<TextView>(Resource.Id.txtHoliDate);
                var txtName = dialog.FindViewById<TextView>(Resource.Id.txtHoliName);
                var txtDay = dialog.FindViewById<TextView>(Resource.Id.txtHoliDay);

                HolidayParentLayout.Visibility = ViewStates.Visible;
                HolidayParentLayout.SetBackgroundColor(new Color((int)Settings.Views.Stores.HolidayScheduleHeaderBackgroundColor));
                lstHoliday.Adapter = new HolidayAdapter(context, fullholidayList);
                txtScheduleTitle.Visibility = ViewStates.Visible;
                ResourceHelpers.SetFrameworkLabelAttributes(txtDate, Settings.Views.Stores.HolidayScheduleDateHeader.Value, Settings.Views.General.ViewSubtitleFont, Settings.Views.Stores.HolidayScheduleHeaderForegroundColor);
                ResourceHelpers.SetFrameworkLabelAttributes(txtName, Settings.Views.Stores.HolidayScheduleNameHeader.Value, Settings.Views.General.ViewSubtitleFont, Settings.Views.Stores.HolidayScheduleHeaderForegroundColor);
                ResourceHelpers.SetFrameworkLabelAttributes(txtDay, Settings.Views.Stores.HolidayScheduleDayHeader.Value, Settings.Views.General.ViewSubtitleFont, Settings.Views.Stores.HolidayScheduleHeaderForegroundColor);
                ResourceHelpers.SetFrameworkLabelAttributes(txtScheduleTitle, Settings.Views.Stores.HolidayScheduleTitle.Value, Settings.Views.General.ViewSubtitleFont, Settings.Views.Stores.HolidayScheduleTitleColor);
            }
            return dialog;
        }

        /// <summary>
        /// Shows one row per expanded holiday day in the same row layout as the hours list, reusing
        /// its three columns for date, name and weekday.
        /// </summary>
        private class HolidayAdapter : ArrayAdapter<HolidayScheduleEntry>
        {
            private List<HolidayScheduleEntry> list = new List<HolidayScheduleEntry>();

            public HolidayAdapter(Context context, List<HolidayScheduleEntry> list)
                : base (context, 0, 0, list)
            {
                // Holds the same list that was passed to the base adapter; GetView indexes this
                // field directly instead of calling GetItem.
                this.list = list;
            }

            public override long GetItemId(int position)
            {
                return position;
            }
			
            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                // A recycled row view is reused and only a missing one is inflated; all three
                // labels are rewritten below, so no stale text remains.
                if (convertView == null)
                    convertView = LayoutInflater.From(Context)
                        .Inflate(Resource.Layout.StoresHoursDialog_item, parent, false);
               
				var txtDate = convertView.FindViewById<TextView>(Resource.Id.txtDay);
				var txtName = convertView.FindViewById<TextView>(Resource.Id.txtOpen);
				var txtDayHoliday = convertView.FindViewById<TextView>(Resource.Id.txtClose);

                HolidayScheduleEntry h = list[position];
                // The date uses the locality date format from settings, and the third column shows
                // the weekday as DayOfWeek.ToString gives it, for example Monday.
                ResourceHelpers.SetFrameworkLabelAttributes(txtDate, h.StartDate.ToString((string)Settings.System.Locality.DateFormat), Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.HolidayScheduleCaptionColor);
                ResourceHelpers.SetFrameworkLabelAttributes(txtName, h.Name, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.HolidayScheduleCaptionColor);
                ResourceHelpers.SetFrameworkLabelAttributes(txtDayHoliday, h.StartDate.DayOfWeek.ToString(), Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.HolidayScheduleCaptionColor);

                return convertView;
            }
        }

        /// <summary>
        /// Shows day, opening time and closing time for each StoreHours entry, and switches a row
        /// to the closed text and holiday color when that weekday is a holiday in the current week.
        /// </summary>
        private class HoursAdapter : ArrayAdapter<StoreHours>
        {
            private static AppSettings Settings { get { return AndroidApp.Settings; } }
            private List<string> dayNames;
            /// <summary>
            /// Day names, exactly as given in StoreHours.Day, whose date in the current week is a
            /// holiday; filled once in the constructor.
            /// </summary>
            private List<string> holiday = new List<string>();
            public HoursAdapter(Context context, List<StoreHours> items, List<HolidayScheduleEntry> holidayList)
                : base(context, 0, 0, items)
            {
                dayNames = new List<string>();

                DayOfWeek nowDayOfWeek = DateTime.Now.DayOfWeek;

                if (holidayList != null && holidayList.Any())
                {
                    items.ForEach(
                        day =>
                        {
                            // Day must be a DayOfWeek name such as Monday; Enum.Parse here is
                            // case-sensitive and throws on any other text.
                            var d = Enum.Parse(typeof(DayOfWeek), day.Day);
                            // Maps the weekday to its date in the current Sunday-based week. With
                            // today Wednesday (3) and Day Monday (1), the offset is -2, two days
                            // ago; Saturday (6) gives +3. The time of day is carried over from
                            // now.
                            DateTime evalDate = DateTime.Now.AddDays((int)d - (int)nowDayOfWeek);
                            // Each expanded day is tested with HolidayScheduleEntry.IsHoliday, and
                            // one match is enough to mark the weekday.
                            if (holidayList.Any(h => h.IsHoliday(evalDate)))
                            {
                                holiday.Add(day.Day);
                            }
                        }
                    );
                }
			}

            /// <summary>
            /// Row ids are simply positions.
            /// </summary>
            public override long GetItemId(int position)
            {
                return position;
            }
			
            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                if (convertView == null)
                {
                    convertView = LayoutInflater.From(Context)
                        .Inflate(Resource.Layout.StoresHoursDialog_item, parent, false);
                }

                var txtDay = convertView.FindViewById<TextView>(Resource.Id.txtDay);
				var txtOpen = convertView.FindViewById<TextView>(Resource.Id.txtOpen);
				var txtClose = convertView.FindViewById<TextView>(Resource.Id.txtClose);

                // Each bind passes the caption color for the day label and both time labels, so a
                // recycled row that was last shown as a holiday is restyled before the holiday
                // check below.
                StoreHours item = GetItem(position);
                ResourceHelpers.SetFrameworkLabelAttributes(txtDay, item.Day, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.StoreHoursCaptionColor);
                string openTime;
                string closeTime;

                if (dayNames.Contains(item.Day.ToLower()))
                {
                    openTime = Settings.Views.Stores.StoreHoursClosedTitle.Value;
                    closeTime = Settings.Views.Stores.StoreHoursClosedTitle.Value;
                }
                else
                {
                    // A time that DateTime.Parse accepts, such as "9:00 AM", is reformatted with
                    // StoreHoursTimeFormat. If parsing fails, the raw text is shown when IsOpen is
                    // true, and the closed title when it is false.
                    try
                    {
                        openTime = DateTime.Parse(item.OpeningTime).ToString(Settings.Views.Stores.StoreHoursTimeFormat.Value);
                    }
                    catch (Exception)
                    {
                        openTime = item.IsOpen ? item.OpeningTime.ToString() : Settings.Views.Stores.StoreHoursClosedTitle.Value;
                    }
                    try
                    {
                        // The closing time follows the same parse-or-fallback rule in its own try
                        // block, so a bad opening time does not affect it.
                        closeTime = DateTime.Parse(item.ClosingTime).ToString(Settings.Views.Stores.StoreHoursTimeFormat.Value);
                    }
                    catch (Exception)
                    {
                        closeTime = item.IsOpen ? item.ClosingTime.ToString() : Settings.Views.Stores.StoreHoursClosedTitle.Value;
                    }
                }

                ResourceHelpers.SetFrameworkLabelAttributes(txtOpen, openTime, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.StoreHoursCaptionColor);
                ResourceHelpers.SetFrameworkLabelAttributes(txtClose, closeTime, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.StoreHoursCaptionColor);

                // Holiday marking runs last and overrides the times set above: both time columns
                // show the closed title, and all three labels take the holiday title color. The
                // match is an exact, case-sensitive comparison with Day.
                if (holiday.Contains(item.Day))
                {
                    ResourceHelpers.SetFrameworkLabelAttributes(txtOpen, Settings.Views.Stores.StoreHoursClosedTitle.Value, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.HolidayScheduleTitleColor);
                    ResourceHelpers.SetFrameworkLabelAttributes(txtClose, Settings.Views.Stores.StoreHoursClosedTitle.Value, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.HolidayScheduleTitleColor);
                    ResourceHelpers.SetFrameworkLabelAttributes(txtDay, item.Day, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.Stores.HolidayScheduleTitleColor);
                }
                return convertView;
            }
        }
    }
}
