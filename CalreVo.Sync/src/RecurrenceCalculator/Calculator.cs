/*
 * Expands a recurrence rule into the dates on which it falls, each carrying the time of day of the
 * rule's start date. CalculateOccurrences first runs ValidateRecurrence and throws its message,
 * then hands the rule to one of six lazy generators chosen by RecurrenceType. Each generator finds
 * a first candidate on or after the start date, then advances by Interval days, weeks, months or
 * years (daily Monday-to-Friday rules step over weekends instead). Before every yield,
 * IsOccurrenceEndDate decides whether the end date is passed or the requested count is reached.
 * The two Nth generators share GetDateTimeFromInstance to pick the nth or last matching day of a
 * month, and the weekday-flag helpers serve both the generators and the validator.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace RecurrenceCalculator
{
    /// <summary>
    /// Has no fields, so each call works only from the recurrence passed in and calls can run
    /// independently.
    /// </summary>
    public class Calculator
    {
        /// <summary>
        /// Returns the occurrences of event
        /// </summary>
        /// <param name="recurrence"></param>
        /// <returns></returns>
        public IEnumerable<DateTime> CalculateOccurrences(IRecurrence recurrence)
        {
            // recurrence must be valid
            var validationResult = ValidateRecurrence(recurrence);
            // This method is not itself an iterator, so an invalid rule throws as soon as it is
            // called, while the generators below run only as the caller enumerates.
            if (!string.IsNullOrEmpty(validationResult))
                throw new ArgumentException(validationResult);

            // Each case returns a lazy sequence; nothing is computed until it is enumerated.
            switch (recurrence.RecurrenceType)
            {
                case RecurrenceType.Daily:
                    return CalculateDailyOccurrence(recurrence);
                case RecurrenceType.Weekly:
                    return CalculateWeeklyOccurrences(recurrence);
                case RecurrenceType.Monthly:
                    return CalculateMonthlyOccurrences(recurrence);
                case RecurrenceType.MonthNth:
                    return CalculateNthMonthlyOccurrences(recurrence);
                case RecurrenceType.Yearly:
                    return CalculateYearlyOccurrences(recurrence);
                case RecurrenceType.YearNth:
                    return CalculateNthYearlyOccurrences(recurrence);
                default:
                    // Validation returns an empty message for unlisted types, so they are rejected
                    // here instead.
                    throw new ArgumentOutOfRangeException();
            }
        }

        /// <summary>
        /// Returns the occurrences of event based on rule RecurrenceType.Daily
        /// </summary>
        /// <returns></returns>
        private IEnumerable<DateTime> CalculateDailyOccurrence(IRecurrence recurrence)
        {
            // Move to the first enabled day, starting at the start date.
            var current = recurrence.StartDate.Date;
            // Runs only when some weekday flag is set, and then stops within seven days because at
            // least one day matches; with no flags the start date itself is the first occurrence.
            while (IsExistWeeklyDay(recurrence) && !IsDaySelected(current, recurrence))
                current = current.AddDays(1);

            var i = 0;
            // The post-increment lets the count check see how many dates were already yielded:
            // Occurrences 3 yields for i = 0, 1, 2 and stops when 3 is tested. With an end date
            // the count is ignored.
            while (!IsOccurrenceEndDate(i++, current, recurrence))
            {
                // Dates are walked at midnight and the start's time is added only on output, so
                // stepping never shifts the time. With exactly Monday to Friday set, the step is 1
                // day, or 3 from Friday, and Interval is ignored; five occurrences from a Thursday
                // give Thu, Fri, Mon, Tue, Wed. With other flags the step is Interval days, and
                // the flags only chose the first date.
                yield return current.Add(recurrence.StartDate.TimeOfDay);

                // Only week day instances are needed in between
                current =
                    IsWeekdaysOnly(recurrence)
                        ? current.AddDays(
                            current.DayOfWeek == DayOfWeek.Friday ? 3 : 1)
                        : current.AddDays(recurrence.Interval);
            }
        }

        /// <summary>
        /// Returns the occurrences of event based on rule RecurrenceType.Weekly
        /// </summary>
        /// <returns></returns>
        private IEnumerable<DateTime> CalculateWeeklyOccurrences(IRecurrence recurrence)
        {
            // "Tick" every week, keeping only those dates that
            // match the spoecified rules.

            // Days in a week.
            var daysPerWeek = 7;

            // Start of the week: sunday.
            var current = recurrence.StartDate.Date;
            // Backs up to the Sunday on or before the start, so every stepped week begins on a
            // Sunday; days of that first week that fall before the start are filtered out below.
            while (current.DayOfWeek != DayOfWeek.Sunday)
                current = current.AddDays(-1);

            // Here i counts only dates actually yielded and is raised at the yield, because a week
            // can yield none or several.
            var i = 0;
            // Tests the week's Sunday. The inner check stops partway through a week once the count
            // is reached or the end date is passed.
            while (!IsOccurrenceEndDate(i, current, recurrence))
            {
                // Evaluate each day in each week, starting with Sunday.
                for (var dayOfWeek = 0; dayOfWeek < daysPerWeek; dayOfWeek++)
                {
                    // Evaluate this day.
                    var evaluate = current.AddDays(dayOfWeek);

                    // End of this week if we're past the range end.
                    if (IsOccurrenceEndDate(i, evaluate, recurrence))
                        break;

                    // Is this day enabled, is it on or after the start date?
                    if (evaluate >= recurrence.StartDate.Date && IsDaySelected(evaluate, recurrence))
                    {
                        // Example: Monday and Wednesday, Interval 2, three occurrences, starting
                        // on a Wednesday. The first week's Monday is skipped and its Wednesday
                        // yields (i = 1). Two weeks later, Monday and Wednesday yield (i = 3).
                        // Thursday's inner check then sees 3 and breaks.
                        yield return evaluate.Add(recurrence.StartDate.TimeOfDay);
                        i++;
                    }
                }
                // Move to the next week.
                current = current.AddDays(daysPerWeek * recurrence.Interval);
            }
        }

        /// <summary>
        /// Returns the occurrences of event based on rule RecurrenceType.Monthly
        /// </summary>
        /// <returns></returns>
        private IEnumerable<DateTime> CalculateMonthlyOccurrences(IRecurrence recurrence)
        {
            // If the start day is past DayOfMonth, the first candidate becomes the 1st of the
            // month Interval months later, which the loop lifts to the target day; starting on the
            // 20th with DayOfMonth 15 and Interval 2 gives the 15th two months later.
            var current = recurrence.StartDate.Date;

            // The day of this month is already over: start at the first of the next month.
            if (current.Day > recurrence.DayOfMonth)
                current = current.AddDays(-1 * (current.Day - 1)).AddMonths(recurrence.Interval);

            var i = 0;
            // Post-increment as in the daily generator: the test sees the number of dates already
            // yielded.
            while (!IsOccurrenceEndDate(i++, current, recurrence))
            {
                // Lifts the day to DayOfMonth, clamped to the month's length. This also undoes
                // AddMonths clamping: with DayOfMonth 31, a 28-day February gives the 28th,
                // AddMonths(1) gives March 28th, and this raises it back to the 31st.
                if (current.Day < recurrence.DayOfMonth)
                    current = current.AddDays(
                        (
                            recurrence.DayOfMonth >
                            DateTime.DaysInMonth(current.Year, current.Month)
                                ? DateTime.DaysInMonth(current.Year, current.Month)
                                : recurrence.DayOfMonth) -
                        current.Day);

                // Checked again because the lift may have moved the date past the end date; i - 1
                // is the count just tested, since i was already incremented.
                if (IsOccurrenceEndDate(i - 1, current, recurrence))
                    yield break;

                // The time of day comes from the start date, as in every generator.
                yield return current.Add(recurrence.StartDate.TimeOfDay);

                // Increment the month.
                current = current.AddMonths(recurrence.Interval);
            }
        }

        /// <summary>
        /// Returns the occurrences of event based on rule RecurrenceType.MonthNth
        /// </summary>
        /// <returns></returns>
        private IEnumerable<DateTime> CalculateNthMonthlyOccurrences(IRecurrence recurrence)
        {
            // Takes the nth matching day of the start month; if that falls before the start date,
            // uses the month Interval months later. For a "second Tuesday" rule starting on the
            // 20th, the first occurrence is Interval months on.
            var current = GetDateTimeFromInstance(recurrence,
                new DateTime(recurrence.StartDate.Year, recurrence.StartDate.Month, 1));

            if (current < recurrence.StartDate.Date)
                current = GetDateTimeFromInstance(recurrence,
                    new DateTime(recurrence.StartDate.Year, recurrence.StartDate.Month, 1)
                        .AddMonths(recurrence.Interval));

            var i = 0;
            // The count test works as in the daily generator.
            while (!IsOccurrenceEndDate(i++, current, recurrence))
            {
                // The next month is computed from the 1st of the current month, so the current
                // result's day of month cannot make AddMonths clamp.
                yield return current.Add(recurrence.StartDate.TimeOfDay);

                // Increment the month.
                current = GetDateTimeFromInstance(recurrence,
                    new DateTime(current.Year, current.Month, 1).AddMonths(recurrence.Interval));
            }
        }

        /// <summary>
        /// Returns the occurrences of event based on rule RecurrenceType.Yearly
        /// </summary>
        /// <returns></returns>
        private IEnumerable<DateTime> CalculateYearlyOccurrences(IRecurrence recurrence)
        {
            // The ternary yields DayOfMonth when it fits the month and the month's length
            // otherwise; DayOfMonth 31 with MonthOfYear 4 gives the 30th.
            var daysInMonth = DateTime.DaysInMonth(recurrence.StartDate.Year, recurrence.MonthOfYear);
            var current = new DateTime(recurrence.StartDate.Year, recurrence.MonthOfYear,
                daysInMonth > recurrence.DayOfMonth ? recurrence.DayOfMonth : daysInMonth);

            // This year's date has already passed, so the first occurrence is Interval years
            // later, with the month length recomputed for that year.
            if (current < recurrence.StartDate.Date)
            {
                daysInMonth = DateTime.DaysInMonth(recurrence.StartDate.Year + recurrence.Interval,
                    recurrence.MonthOfYear);
                current = new DateTime(recurrence.StartDate.Year + recurrence.Interval, recurrence.MonthOfYear,
                    daysInMonth > recurrence.DayOfMonth ? recurrence.DayOfMonth : daysInMonth);
            }

            var i = 0;
            // Post-increment count check, as in the other generators.
            while (!IsOccurrenceEndDate(i++, current, recurrence))
            {
                // The next date is built fresh for each new year, so a clamp does not carry over:
                // February 29 yields the 29th in leap years and the 28th otherwise.
                yield return current.Add(recurrence.StartDate.TimeOfDay);

                // Increment the year.
                daysInMonth = DateTime.DaysInMonth(current.Year + recurrence.Interval, recurrence.MonthOfYear);
                current = new DateTime(current.Year + recurrence.Interval, recurrence.MonthOfYear,
                    daysInMonth > recurrence.DayOfMonth ? recurrence.DayOfMonth : daysInMonth);
            }
        }

        /// <summary>
        /// Returns the occurrences of event based on rule RecurrenceType.YearNth
        /// </summary>
        /// <returns></returns>
        private IEnumerable<DateTime> CalculateNthYearlyOccurrences(IRecurrence recurrence)
        {
            // Same as the monthly Nth search, but always in MonthOfYear and stepping whole years.
            var current = GetDateTimeFromInstance(recurrence,
                new DateTime(recurrence.StartDate.Year, recurrence.MonthOfYear, 1));

            if (current < recurrence.StartDate.Date)
                current = GetDateTimeFromInstance(recurrence,
                    new DateTime(recurrence.StartDate.Year + recurrence.Interval, recurrence.MonthOfYear, 1));

            var i = 0;
            // Post-increment count check, as above.
            while (!IsOccurrenceEndDate(i++, current, recurrence))
            {
                yield return current.Add(recurrence.StartDate.TimeOfDay);

                // Increment the year.
                current = GetDateTimeFromInstance(recurrence,
                    new DateTime(current.Year + recurrence.Interval, recurrence.MonthOfYear, 1));
            }
        }

        /// <summary>
        /// True when at least one weekday flag is set; it gates the daily first-day search and the
        /// validation of the weekly and Nth rules.
        /// </summary>
        private bool IsExistWeeklyDay(IRecurrence recurrence)
        {
            return
                recurrence.Sunday || recurrence.Monday || recurrence.Tuesday || recurrence.Wednesday
                || recurrence.Thursday || recurrence.Friday || recurrence.Saturday;
        }

        /// <summary>
        /// True only for exactly Monday to Friday with neither weekend day; it switches daily
        /// stepping to skip weekends.
        /// </summary>
        private bool IsWeekdaysOnly(IRecurrence recurrence)
        {
            return (recurrence.Monday && recurrence.Tuesday && recurrence.Wednesday
                    && recurrence.Thursday && recurrence.Friday)
                && !(recurrence.Saturday || recurrence.Sunday);
        }

        /// <summary>
        /// True only for exactly Saturday and Sunday with no weekday.
        /// </summary>
        private bool IsWeekendOnly(IRecurrence recurrence)
        {
            return (recurrence.Saturday && recurrence.Sunday)
                && !(recurrence.Monday || recurrence.Tuesday || recurrence.Wednesday
                     || recurrence.Thursday || recurrence.Friday);
        }

        /// <summary>
        /// Decides which days count as matches in the nth-day search. The two shortcuts return what
        /// IsDaySelected returns for those exact flag sets, so each day is matched by its own
        /// weekday flag.
        /// </summary>
        private bool IsRightDay(IRecurrence recurrence, DateTime evaluate)
        {
            if (IsDayOfWeekend(evaluate) && IsWeekendOnly(recurrence))
                return true;
            if (!IsDayOfWeekend(evaluate) && IsWeekdaysOnly(recurrence))
                return true;
            if (IsWeekdaysOnly(recurrence) || IsWeekendOnly(recurrence))
                return false;
            return IsDaySelected(evaluate, recurrence);
        }

        /// <summary>
        /// The end date is inclusive and compared by date only. Validation ensures exactly one of
        /// end date or count is set; when the end date is set, i is ignored.
        /// </summary>
        private bool IsOccurrenceEndDate(int i, DateTime evaluate, IRecurrence recurrence)
        {
            if (recurrence.EndDate.HasValue)
                return evaluate.Date > recurrence.EndDate.Value.Date;
            return i >= recurrence.Occurrences;
        }

        /// <summary>
        /// True when the date's own weekday flag is set.
        /// </summary>
        private bool IsDaySelected(DateTime evaluate, IRecurrence recurrence)
        {
            return (evaluate.DayOfWeek == DayOfWeek.Sunday && recurrence.Sunday) ||
                   (evaluate.DayOfWeek == DayOfWeek.Monday && recurrence.Monday) ||
                   (evaluate.DayOfWeek == DayOfWeek.Tuesday && recurrence.Tuesday) ||
                   (evaluate.DayOfWeek == DayOfWeek.Wednesday && recurrence.Wednesday) ||
                   (evaluate.DayOfWeek == DayOfWeek.Thursday && recurrence.Thursday) ||
                   (evaluate.DayOfWeek == DayOfWeek.Friday && recurrence.Friday) ||
                   (evaluate.DayOfWeek == DayOfWeek.Saturday && recurrence.Saturday);
        }

        private bool IsDayOfWeekend(DateTime evaluate)
        {
            return evaluate.DayOfWeek == DayOfWeek.Sunday || evaluate.DayOfWeek == DayOfWeek.Saturday;
        }

        /// <summary>
        /// Uses only the year and month of day, and returns a date in that month.
        /// </summary>
        private DateTime GetDateTimeFromInstance(IRecurrence recurrence, DateTime day)
        {
            var evaluate = new DateTime(day.Year, day.Month, 1);
            // Instances 1 to 4 count forward from the 1st; any larger value searches backward for
            // the last matching day.
            if (recurrence.Instance <= 4)
            {
                var instanceCount = 1;
                // If no day matches, the loop ends with evaluate on the month's last day. With any
                // flag set, a fourth match always exists, because every weekday occurs at least
                // four times in a month.
                for (var i = 1; i <= DateTime.DaysInMonth(evaluate.Year, evaluate.Month); i++)
                {
                    evaluate = new DateTime(evaluate.Year, evaluate.Month, i);

                    if (!IsRightDay(recurrence, evaluate)) continue;
                    // The check comes before the increment, so instanceCount is the number of the
                    // current match; with Monday and Wednesday set and Instance 3, the third of
                    // those days in calendar order is returned.
                    if (instanceCount == recurrence.Instance) break;
                    instanceCount++;
                }
            }
            else
            {
                var daysInMonth = DateTime.DaysInMonth(evaluate.Year, evaluate.Month);
                // The first match found walking down from the last day is the last matching day;
                // if none matches, evaluate ends on the 1st.
                for (var i = daysInMonth; i >= 1; i--)
                {
                    evaluate = new DateTime(evaluate.Year, evaluate.Month, i);

                    if (IsRightDay(recurrence, evaluate)) break;
                }
            }
            return evaluate;
        }

        /// <summary>
        /// Validates the recurrence
        /// </summary>
        /// <param name="recurrence"></param>
        /// <returns></returns>
        public string ValidateRecurrence(IRecurrence recurrence)
        {
            // Rules are checked in order and the first failing rule's message is returned.
            if (recurrence.Occurrences > 0 && recurrence.EndDate != null)
                return "End date and no. of occurrences cannot have values together";

            if (recurrence.Occurrences <= 0 && recurrence.EndDate == null)
                return "One of end date and no. of occurrences must have value";

            // Compares dates only, so a start and end on the same day with different times is
            // accepted.
            if (recurrence.EndDate != null && recurrence.StartDate.Date > recurrence.EndDate.Value.Date)
                return "Start date cannot after end date";

            if (recurrence.RecurrenceType == RecurrenceType.Daily)
            {
                // Daily rules pass with either a positive interval or exactly Monday to Friday
                // set.
                if (recurrence.Interval < 1 && !IsWeekdaysOnly(recurrence))
                {
                    return "Daily recurrence must have interval great than 0 or existing weekly on";
                }
            }
            else if (recurrence.RecurrenceType == RecurrenceType.Weekly)
            {
                // Weekly rules need a selected day; otherwise the generator would never yield.
                if (recurrence.Interval < 1 || !IsExistWeeklyDay(recurrence))
                {
                    return "Weekly recurrence must have interval great than 0 and at least one day selected";
                }
            }
            else if (recurrence.RecurrenceType == RecurrenceType.Monthly)
            {
                // DayOfMonth above a month's length is accepted; the generator clamps it to the
                // last day.
                if (recurrence.Interval < 1 || recurrence.DayOfMonth < 1)
                {
                    return "Monthly recurrence must have interval great than 0 and day of month great than 0";
                }
            }
            else if (recurrence.RecurrenceType == RecurrenceType.MonthNth)
            {
                // Instance 5 reaches the backward search, which means the last matching day of the
                // month.
                if (recurrence.Interval < 1 || recurrence.Instance < 1 || recurrence.Instance > 5 ||
                    !IsExistWeeklyDay(recurrence))
                {
                    return "Specific day of specific // month recurrence must have interval great than 0, instance great than 0 and lesser " +
                           "than 6 and at least one day selected";
                }
            }
            else if (recurrence.RecurrenceType == RecurrenceType.Yearly)
            {
                // As for monthly rules, DayOfMonth past the month's length is clamped by the
                // generator.
                if (recurrence.Interval < 1 || recurrence.DayOfMonth < 1 || recurrence.MonthOfYear < 1 ||
                    recurrence.MonthOfYear > 12)
                {
                    return "Yearly recurrence must have interval great than 0, day of month great than or equal 1 " +
                           "and month of year between from 1 to 12";
                }
            }
            else if (recurrence.RecurrenceType == RecurrenceType.YearNth)
            {
                // Any Instance above 4 resolves to the last matching day in MonthOfYear.
                if (recurrence.Interval < 1 || recurrence.Instance < 1 || recurrence.MonthOfYear < 1 ||
                    !IsExistWeeklyDay(recurrence))
                {
                    return "Yearly recurrence must have interval great than 0 and instance great than or equal 1 " +
                           "and month of year great than or equal 1" +
                           "and at least one day selected";
                }
            }

            // An empty string means the rule is valid; CalculateOccurrences tests for it with
            // IsNullOrEmpty.
            return string.Empty;
        }
    }
}
