using System;
using System.Collections.Generic;

namespace CalreVo.Wpf
{
    public class CalendarTools
    {

        /// <summary>
        /// Gets the max date
        /// </summary>


        public static DateTime DateMaxValue
        {
            get
            {
                // Midnight of the last day, so this is earlier than DateTime.MaxValue.
                return new DateTime(9999, 12, 31);
            }
        }

        /// <summary>
        /// Gets the min date
        /// </summary>

        public static DateTime DateMinValue
        {
            get
            {
                return new DateTime(1753, 1, 1);
            }
        }

        /// <summary>
        /// Datetime with minute accurracy e.g 2004-1-1 13:23:00.000
        /// </summary>
        /// <returns>p_Date in minute accuracy e.g 2004-1-1 13:23:00.000</returns>
        public static DateTime DateTimeInMinutes(DateTime p_Date)
        {
            // Drops seconds and sub-second ticks. For example, 13:23:45.678 becomes 13:23:00.000.
            var l_DateTime = p_Date.Date;
            l_DateTime = l_DateTime.AddHours(p_Date.Hour);
            l_DateTime = l_DateTime.AddMinutes(p_Date.Minute);
            return l_DateTime;
        }

        /// <summary>
        /// Gets the number of days from the first DayOfWeek forward to the second one.
        /// </summary>
        /// <param name="p_day1">The DayOfWeek to start with</param>
        /// <param name="p_Day2">The DayOfWeek to end with</param>
        /// <returns>The number of days between 0 and 6</returns>
        public static int DayOfWeek_Difference(DayOfWeek p_day1, DayOfWeek p_Day2)
        {
            // Adding 7 keeps the left operand non-negative, since C# % keeps the sign of the
            // dividend. For example, Saturday (6) to Monday (1) gives (7 - 5) % 7 = 2.
            return (7 + ((int)p_Day2 - (int)p_day1)) % 7;
        }

        /// <summary>
        /// Get a value according to the day of the mask given. It retruns something like this.
        /// Sunday = 1
        /// Monday = 2
        /// Tuesday = 4
        /// Wednesday = 8
        /// Thursday = 16
        /// Friday = 32
        /// Saturday = 64
        /// </summary>
        /// <param name="p_Date">Date to get value for.</param>
        public static int DayOfWeek_MaskValue(DateTime p_Date)
        {
            return (int)Math.Pow(2, (int)p_Date.DayOfWeek);
        }

        /// <summary>
        /// Get a value according to the day of the mask given. It retruns something like this.
        /// Sunday = 1
        /// Monday = 2
        /// Tuesday = 4
        /// Wednesday = 8
        /// Thursday = 16
        /// Friday = 32
        /// Saturday = 64
        /// </summary>
        /// <param name="p_day">The day to get the mask for</param>
        /// <returns>Returns a mask representation, e.g Sunday 1, Monday 2, etc</returns>
        public static int DayOfWeek_MaskValue(DayOfWeek p_day)
        {
            return (int)Math.Pow(2, (int)p_day);
        }
        #region " DayOfWeekMask "
        /// <summary>
        /// Checks if the specifed date's dayofweek is selected in the given mask.
        /// </summary>
        /// <param name="p_Date">Date to check with</param>
        /// <param name="p_DayOfWeekMask">Mask to check against</param>
        /// <returns>true if the specifed date is selected in the given mask else not</returns>
        public static bool DayOfWeek_IsSelected(DateTime p_Date, short p_DayOfWeekMask)
        {
            var day = (int)Math.Pow(2, (int)p_Date.DayOfWeek);
            // Mask bits follow DayOfWeek_MaskValue, so Sunday is bit 1.
            return (p_DayOfWeekMask & day) == day;
        }

        /// <summary>
        /// Extracts all DayOfWeeks from the given mask
        /// </summary>
        /// <param name="p_DayOfWeekMask">Mask to extract from</param>
        /// <returns>All DayOfWeeks from the given mask</returns>
        public static List<System.DayOfWeek> DayOfWeek_FromMask(short p_DayOfWeekMask)
        {
            var l_day = 0;
            Int32 l_Mask;
            var res = new List<DayOfWeek>();
            if (p_DayOfWeekMask != 0)
            {
                l_Mask = (int)Math.Pow(2, 0);
                while (true)
                {
                    // Bits are read from the lowest up, so the list comes out Sunday first. A zero
                    // mask gives an empty list.
                    if ((p_DayOfWeekMask & l_Mask) != 0)
                        res.Add((DayOfWeek)l_day);
                    l_Mask <<= 1;
                    l_day += 1;
                    if (l_Mask >= 256)
                        break; 
                }
            }

            return res;
        }

        /// <summary>
        /// Extracts TThe first DayOfWeek from the given mask
        /// </summary>
        /// <param name="p_DayOfWeekMask">Mask to extract from</param>
        /// <returns>The first DayOfWeek from thegiven mask</returns>
        public static DayOfWeek DayOfWeek_FirstDayFromMask(short p_DayOfWeekMask)
        {
            Int32 l_Mask = (int)Math.Pow(2, 0);
            var l_day = 0;

            if (p_DayOfWeekMask != 0)
            {
                // A nonzero mask always has a set bit, so this ends at the lowest one. For
                // example, mask 36 (Tuesday 4 + Friday 32) gives Tuesday.
                while ((p_DayOfWeekMask & l_Mask) == 0)
                {
                    l_Mask <<= 1;
                    l_day += 1;
                }
                return (DayOfWeek)l_day;
            }

            // An empty mask gives Sunday, the same result as a mask holding only Sunday.
            return DayOfWeek.Sunday;
        }

        /// <summary>
        /// Extracts the next DayOfWeek from the given DayOfWeek and the mask
        /// </summary>
        /// <param name="p_curDay">DayOfWeek to start with</param>
        /// <param name="p_DayOfWeekMask">Mask to extract from</param>
        /// <returns>The next DayOfWeek from the given DayOfWeek and the mask.</returns>
        public static DayOfWeek DayOfWeek_NextDayFromMask(DayOfWeek p_curDay, short p_DayOfWeekMask)
        {
            Int32 l_Mask;
            // The scan starts at the day after p_curDay, with its mask bit and number kept in
            // step. When no selected day follows it up to Saturday, the scan wraps to Sunday. For
            // example, from Friday with mask 10 (Monday 2 + Wednesday 8), Saturday's bit 64 is
            // clear, so the scan restarts and returns Monday.
            l_Mask = (int)Math.Pow(2, (int)p_curDay + 1);
            var l_day = (int)p_curDay + 1;

            if (p_DayOfWeekMask != 0)
            {
                while (true)
                {
                    while ((p_DayOfWeekMask & l_Mask) == 0 && l_Mask < 128)
                    {
                        l_Mask <<= 1;
                        l_day += 1;
                    }
                    // A mask of 128 means the scan passed Saturday without a match, so it restarts
                    // at Sunday (mask 1, day 0). The current day can come back only after the
                    // wrap, e.g. from Saturday with mask 64.
                    if (l_Mask != 128)
                        break;
                    l_Mask = 1;
                    l_day = 0;
                }
                return (DayOfWeek)l_day;
            }

            return DayOfWeek.Sunday;
        }
        #endregion



        /// <summary>
        /// Steps back to the latest date on or before p_Date that falls on p_FirstDayOfWeek,
        /// keeping the time of day.
        /// </summary>
        public static DateTime GetFirstDayOfWeek(DateTime p_Date, DayOfWeek p_FirstDayOfWeek)
        {
            var DayDiff = (int)p_Date.DayOfWeek - (int)p_FirstDayOfWeek;
            // if the DayDiff is neg value fix it by adding to 7.
            // e.g lets asume that there is an event on thur but the first day of week is set as sat
            // the value of p_Date.DayOfWeek is 4 and p_FirstDayOfWeek(sat) = 6 so 4-6 = -2 so we handle it below
            if (DayDiff < 0)
                DayDiff += 7;
            return p_Date.AddDays(-DayDiff);
        }

        /// <summary>
        /// Gets the first day of a given months
        /// </summary>
        /// <param name="p_Date">month to get the first day for.</param>
        /// <returns>Returns first day of a given months</returns>
        public static DateTime GetFirstDayOfMonth(DateTime p_Date)
        {
            var d = new DateTime(p_Date.Year, p_Date.Month, 1);
            // The time of day of p_Date is carried over; only the day becomes 1.
            return d.Add(p_Date.TimeOfDay);
        }

        /// <summary>
        /// Gets the last day of a given months
        /// </summary>
        /// <param name="p_Date">month to get the last day for.</param>
        /// <returns>Returns the last day of a given months</returns>
        public static DateTime GetLastDayOfMonth(DateTime p_Date)
        {
            DateTime ret;
            var l_FirstDateOfMonth = new DateTime(p_Date.Year, p_Date.Month, 1);
            // Stepping to the next month's first day and back one day works for every month
            // length. For example, February 2024 gives March 1 minus 1, so February 29.
            l_FirstDateOfMonth = l_FirstDateOfMonth.AddMonths(1);
            ret = l_FirstDateOfMonth.AddDays(-1);
            return ret.Add(p_Date.TimeOfDay);
        }

        /// <summary>
        /// Creates a DateTime object that represents a valid date.
        /// </summary>
        /// <param name="p_intYear">The year</param>
        /// <param name="p_shrMonth">The month</param>
        /// <param name="p_shtDay">The day</param>
        /// <returns>a DateTime object that represents a valid date.</returns>
        public static DateTime GetValidDate(int p_intYear, short p_shrMonth, short p_shtDay)
        {
            DateTime valRet;
            // Set the return value to a valid date
            valRet = DateMinValue;
            short l_day = 1;
            // This line ensures that a faulty date e.g April 31 - April has 30
            // days - will not cause an error.
            // This prevents the error by making the date April 30.

            try
            {
                // Year 9999 is rejected along with years out of range. This also keeps
                // GetLastDayOfMonth away from December 9999, where AddMonths(1) would throw.
                if ((p_intYear > 0) && (p_intYear < 9999))
                {
                    if ((p_shrMonth > 0) && (p_shrMonth < 13))
                    {
                        // Days 1 to 28 exist in every month, so they are built directly.
                        if ((p_shtDay > 0) && (p_shtDay <= 28))
                        {
                            valRet = new DateTime(p_intYear, p_shrMonth, p_shtDay);
                        }
                        else if (p_shtDay > 28)
                        {
                            // A day past 28 is clamped to the month's last day. For example, 2023,
                            // 2, 30 gives February 28.
                            var l_lastDay = GetLastDayOfMonth(new DateTime(p_intYear, p_shrMonth, 1));
                            l_day = (short)l_lastDay.Day;
                            if (l_day < p_shtDay)
                            {
                                valRet = new DateTime(p_intYear, p_shrMonth, l_day);
                            }
                            else
                                valRet = new DateTime(p_intYear, p_shrMonth, p_shtDay);
                        }
                        else
                            valRet = DateMinValue;
                    }
                    else
                        valRet = DateMinValue;
                }
                else
                    valRet = DateMinValue;
            }
            catch (Exception)
            {
                // Any input that fails here gives DateMinValue rather than an exception, the same
                // as the range checks above.
                valRet = DateMinValue;
            }
            return valRet;
        }

        /// <summary>
        /// Returns the next occurance of the DayOfWeek from a given date
        /// </summary>
        /// <param name="p_Date">Date to start search with</param>
        /// <param name="p_dayOfWeek">The DayOfWeek to look for</param>
        /// <returns>Returns the next occurance of the DayOfWeek from a given date</returns>
        public static DateTime Next(DateTime p_Date, DayOfWeek p_dayOfWeek)
        {
            int intResult;
            // The same weekday gives 0, so the start date itself is returned. For example,
            // Wednesday (3) to Monday (1) gives -2 + 7 = 5 days ahead.
            intResult = (int)p_dayOfWeek - (int)p_Date.DayOfWeek;
            if (((int)p_dayOfWeek < (int)p_Date.DayOfWeek))
            {
                intResult = 7 + intResult;
            }
            p_Date = p_Date.AddDays(intResult);
            return p_Date;
        }

        /// <summary>
        /// Tells if an event using the given variables will be true for the whole day
        /// </summary>
        /// <param name="p_StartDate">Startdate as date and or time</param>
        /// <param name="p_intDuration_inMinutes">Duration in minutes</param>
        /// <returns>Returns true if the event will be true for the whole day and false if not</returns>
        public static bool GetAllDay(DateTime p_StartDate, double p_intDuration_inMinutes)
        {
            var l_TimeSpan = p_StartDate.TimeOfDay;
            // Whole day means the event starts at midnight and lasts a whole number of days, at
            // 1440 minutes each. For example, 2880 gives true, while 1500 or a fractional duration
            // gives false.
            if (l_TimeSpan.Equals(TimeSpan.Zero) == true & p_intDuration_inMinutes >= 1440 == true)
            {
                if (p_intDuration_inMinutes % 1440 == 0)
                   return true; 
                return false;
            }
            return false;
        }
    }


}
