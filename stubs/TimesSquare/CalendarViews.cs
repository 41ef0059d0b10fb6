// Stand-in for the TimesSquare calendar library's bound types (the jar's generated classes, which 009's binding assembly compiles in): calendar views with no drawing.
using System;
using Android.Content;

namespace Square.TimesSquare
{
    public interface ICalendarCellDecorator
    {
        void Decorate(CalendarCellView cellView, Java.Util.Date date);
    }

    public class CalendarCellView : global::Android.Views.ViewGroup
    {
        public CalendarCellView(Context context) : base(context)
        {
        }
    }

    public class CalendarPickerView : global::Android.Views.ViewGroup
    {
        public CalendarPickerView(Context context) : base(context)
        {
        }

        // A Java date (milliseconds since 1970 UTC) as a local DateTime.
        public static DateTime GetDate(Java.Util.Date date) =>
            DateTimeOffset.FromUnixTimeMilliseconds(date.Time).LocalDateTime;
    }
}
