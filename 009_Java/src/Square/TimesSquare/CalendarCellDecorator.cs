/*
 * Lets subclasses decorate cells with a DateTime: the explicit interface method converts the Java
 * date first, then calls the abstract overload.
 */
using System;

namespace Square.TimesSquare
{
	public abstract class CalendarCellDecorator : Java.Lang.Object, ICalendarCellDecorator
	{
		public abstract void Decorate (CalendarCellView cellView, DateTime date);

		void ICalendarCellDecorator.Decorate (CalendarCellView cellView, Java.Util.Date date)
		{
			Decorate (cellView, CalendarPickerView.GetDate (date));
		}
	}
}
