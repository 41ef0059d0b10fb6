using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.UI.Stores.Helpers
{
    public class StoresHelper
    {
        public string FormatHoursOfOperation(List<StoreHours> hoursOfOperationList)
        {
            var hours = new StringBuilder();

            if (hoursOfOperationList != null && hoursOfOperationList.Any())
            {
                string[] dayNames = CultureInfo.CurrentCulture.DateTimeFormat.AbbreviatedDayNames;

                foreach (StoreHours storeHour in hoursOfOperationList)
                {
                    object enumValue = Enum.Parse(typeof(DayOfWeek), storeHour.Day);
                    string day = dayNames[(int)enumValue];
                    if (storeHour.IsOpen)
                    {
                        string openingTime = DateTime.Parse(storeHour.OpeningTime).ToString("h:mm tt");
                        string closingTime = DateTime.Parse(storeHour.ClosingTime).ToString("h:mm tt");

                        hours.AppendLine($"{day}\t\t {openingTime} - {closingTime}");
                    }
                    else
                    {
                        hours.AppendLine($"{day}\t\t Closed");
                    }
                }
            }

            return hours.ToString();
        }

        public string FormatTodaysHoursOfOperation(List<StoreHours> hoursOfOperationList)
        {
            if (hoursOfOperationList != null && hoursOfOperationList.Any())
            {
                string today = DateTime.Now.DayOfWeek.ToString();

                // Get today's hours of operation from the list
                StoreHours hoursOfOperation = hoursOfOperationList.FirstOrDefault(i => today.Equals(i.Day));

                if (hoursOfOperation != null && hoursOfOperation.IsOpen)
                {
                    string openingTime = DateTime.Parse(hoursOfOperation.OpeningTime).ToString("h:mm tt");
                    string closingTime = DateTime.Parse(hoursOfOperation.ClosingTime).ToString("h:mm tt");

                    return $"{openingTime} - {closingTime}";
                }
            }

            return string.Empty;
        }
        
        public string FormatTodaysHoursOfOperation(string hoursOfOperation)
        {
            if (!string.IsNullOrEmpty(hoursOfOperation))
            {
                if (hoursOfOperation.Equals("-"))
                {
                    return "-";
                }

                using (StringReader reader = new StringReader(hoursOfOperation))
                {
                    string weekdayHoursString = reader.ReadLine();
                    string saturdayHoursString = reader.ReadLine();
                    string sundayHoursString = reader.ReadLine();

                    switch (DateTime.Now.DayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            return GetWorkTime(sundayHoursString);
                        case DayOfWeek.Saturday:
                            return GetWorkTime(saturdayHoursString);
                        default:
                            return GetWorkTime(weekdayHoursString);
                    }
                }
            }

            return string.Empty;
        }

        private string GetWorkTime(string workHours)
        {
            if (string.IsNullOrWhiteSpace(workHours))
            {
                return string.Empty;
            }

            int firstNumberIndex = -1;
            int firstDashIndex;

            for (int i = 0; i < workHours.Length; i++)
            {
                if (char.IsDigit(workHours[i]))
                {
                    firstNumberIndex = i;
                    break;
                }
            }

            if (firstNumberIndex > -1)
            {
                return workHours.Substring(firstNumberIndex).Trim();
            }

            firstDashIndex = workHours.IndexOf('-');

            if (firstDashIndex > -1)
            {
                return workHours.Substring(firstDashIndex).Trim();
            }

            return string.Empty;
        }
    }
}
