/*
 * Checks the dates the Calculator produces from RecurrenceSettings for daily, weekly, monthly,
 * yearly and nth-weekday series, and the arguments it refuses. Each test builds a rule, turns it
 * into an array through Occurrences and compares it with dates worked out by hand. Month-end
 * clamping, leap days, counts, inclusive end dates and the kept time of day are each fixed by at
 * least one expected array.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using CalreVo.Sync.Outlook_Local;
using RecurrenceCalculator;
using Xunit;

namespace ReflexClient.Tests
{
    // Occurrences of a series as claSourceOutlookLocal has them computed: its RecurrenceSettings
    // handed to the Calculator.
    public class RecurrenceTests
    {
        /// <summary>
        /// Seconds are always zero, and hour and minute default to midnight, so date-only
        /// expectations match occurrences computed from a midnight StartDate.
        /// </summary>
        private static DateTime D(int y, int m, int d, int h = 0, int min = 0) => new DateTime(y, m, d, h, min, 0);

        /// <summary>
        /// ToArray forces the whole sequence, so a rule that never ends would hang here rather than
        /// return.
        /// </summary>
        private static DateTime[] Occurrences(RecurrenceSettings rule) => new Calculator().CalculateOccurrences(rule).ToArray();

        private static RecurrenceSettings EveryDayOfTheWeek(RecurrenceSettings rule)
        {
            // Sets all seven weekday flags and returns the same instance, so it can wrap an object
            // initializer inline.
            rule.Sunday = rule.Monday = rule.Tuesday = rule.Wednesday = rule.Thursday = rule.Friday = rule.Saturday = true;
            return rule;
        }

        [Fact]
        public void DailySeriesStepsByItsIntervalAndKeepsTheStartTime()
        {
            // Interval 2 from Monday 1 January gives the 1st, 3rd and 5th, each at the 9:30 of
            // StartDate, and the count of 3 stops the series.
            var rule = EveryDayOfTheWeek(new RecurrenceSettings { RecurrenceType = RecurrenceType.Daily, StartDate = D(2024, 1, 1, 9, 30), Interval = 2, Occurrences = 3 });
            Assert.Equal(new[] { D(2024, 1, 1, 9, 30), D(2024, 1, 3, 9, 30), D(2024, 1, 5, 9, 30) }, Occurrences(rule));

            // With no weekday flags set, the interval alone steps the series.
            var noDays = new RecurrenceSettings { RecurrenceType = RecurrenceType.Daily, StartDate = D(2024, 1, 1, 9, 30), Interval = 2, Occurrences = 3 };
            // Runs on its own task with a ten-second wait, so a series that never advances fails
            // the test instead of stalling the run.
            var steps = Task.Run(() => Occurrences(noDays));
            Assert.True(steps.Wait(10000), "the daily series never ends");
            Assert.Equal(new[] { D(2024, 1, 1, 9, 30), D(2024, 1, 3, 9, 30), D(2024, 1, 5, 9, 30) }, steps.Result);
        }

        [Fact]
        public void WeeklySeriesFallsOnItsDaysUpToItsEndDateIncluded()
        {
            // From Wednesday 3 January: Wed 3, Mon 8, Wed 10, Mon 15. The EndDate is 15 January at
            // midnight, yet the 14:00 occurrence that day is kept, so the end is compared by day
            // and included.
            var rule = new RecurrenceSettings { RecurrenceType = RecurrenceType.Weekly, StartDate = D(2024, 1, 3, 14, 0), Interval = 1, Monday = true, Wednesday = true, EndDate = D(2024, 1, 15) };
            Assert.Equal(new[] { D(2024, 1, 3, 14, 0), D(2024, 1, 8, 14, 0), D(2024, 1, 10, 14, 0), D(2024, 1, 15, 14, 0) }, Occurrences(rule));
        }

        [Fact]
        public void MonthlySeriesBeginsAtTheFirstDayOfMonthAfterItsStart()
        {
            // The 20 January start is past day 15, so January is skipped and the series runs 15
            // February, March and April, keeping 8:00.
            var rule = new RecurrenceSettings { RecurrenceType = RecurrenceType.Monthly, StartDate = D(2024, 1, 20, 8, 0), Interval = 1, DayOfMonth = 15, Occurrences = 3 };
            Assert.Equal(new[] { D(2024, 2, 15, 8, 0), D(2024, 3, 15, 8, 0), D(2024, 4, 15, 8, 0) }, Occurrences(rule));
        }

        [Fact]
        public void YearlySeriesRepeatsItsDateEachYearUntilItsEndDate()
        {
            var rule = new RecurrenceSettings { RecurrenceType = RecurrenceType.Yearly, StartDate = D(2024, 3, 10), Interval = 1, MonthOfYear = 3, DayOfMonth = 10, EndDate = D(2026, 12, 31) };
            Assert.Equal(new[] { D(2024, 3, 10), D(2025, 3, 10), D(2026, 3, 10) }, Occurrences(rule));
        }

        [Fact]
        public void MonthEndsAreClampedToEachMonthsLength()
        {
            // Day 31 becomes the month's last day where the month is shorter (28 February 2023, 30
            // April). March goes back to the 31st, so clamping does not carry into later months.
            var day31 = new RecurrenceSettings { RecurrenceType = RecurrenceType.Monthly, StartDate = D(2023, 1, 31), Interval = 1, DayOfMonth = 31, Occurrences = 4 };
            Assert.Equal(new[] { D(2023, 1, 31), D(2023, 2, 28), D(2023, 3, 31), D(2023, 4, 30) }, Occurrences(day31));

            var day30 = new RecurrenceSettings { RecurrenceType = RecurrenceType.Monthly, StartDate = D(2024, 1, 30), Interval = 1, DayOfMonth = 30, Occurrences = 2 };
            // February 2024 has 29 days, so day 30 becomes the 29th.
            Assert.Equal(new[] { D(2024, 1, 30), D(2024, 2, 29) }, Occurrences(day30));

            var day31UntilMarch30 = new RecurrenceSettings { RecurrenceType = RecurrenceType.Monthly, StartDate = D(2023, 1, 31), Interval = 1, DayOfMonth = 31, EndDate = D(2023, 3, 30) };
            // The clamped 28 February is inside the 30 March end, while 31 March is past it.
            Assert.Equal(new[] { D(2023, 1, 31), D(2023, 2, 28) }, Occurrences(day31UntilMarch30));

            var lastFriday = new RecurrenceSettings { RecurrenceType = RecurrenceType.MonthNth, StartDate = D(2024, 1, 1), Interval = 1, Instance = 5, Friday = true, Occurrences = 3 };
            // Instance 5 gives the fifth Friday where a month has one (29 March) and otherwise the
            // last (26 January, 23 February, each month having four).
            Assert.Equal(new[] { D(2024, 1, 26), D(2024, 2, 23), D(2024, 3, 29) }, Occurrences(lastFriday));
        }

        [Fact]
        public void LeapDayYearlySeriesFallsBackToFebruary28OutsideLeapYears()
        {
            var rule = new RecurrenceSettings { RecurrenceType = RecurrenceType.Yearly, StartDate = D(2024, 2, 29), Interval = 1, MonthOfYear = 2, DayOfMonth = 29, Occurrences = 5 };
            // 29 February becomes the 28th in 2025 to 2027 and is the 29th again in 2028.
            Assert.Equal(new[] { D(2024, 2, 29), D(2025, 2, 28), D(2026, 2, 28), D(2027, 2, 28), D(2028, 2, 29) }, Occurrences(rule));
        }

        [Fact]
        public void CountsStopTheSeriesEvenInTheMiddleOfAWeek()
        {
            var weekly = new RecurrenceSettings { RecurrenceType = RecurrenceType.Weekly, StartDate = D(2024, 1, 1), Interval = 1, Monday = true, Wednesday = true, Friday = true, Occurrences = 4 };
            // The count is of single dates, not of weeks: Mon 1, Wed 3, Fri 5, then Mon 8 ends the
            // series before Wednesday 10.
            Assert.Equal(new[] { D(2024, 1, 1), D(2024, 1, 3), D(2024, 1, 5), D(2024, 1, 8) }, Occurrences(weekly));

            var workdays = new RecurrenceSettings { RecurrenceType = RecurrenceType.Daily, StartDate = D(2024, 1, 5), Interval = 1, Monday = true, Tuesday = true, Wednesday = true, Thursday = true, Friday = true, Occurrences = 3 };
            // With weekday flags a daily rule skips the other days: from Friday 5 January it jumps
            // the weekend to Monday 8 and Tuesday 9.
            Assert.Equal(new[] { D(2024, 1, 5), D(2024, 1, 8), D(2024, 1, 9) }, Occurrences(workdays));
        }

        [Fact]
        public void ARuleNeedsAnEndDateOrACountButNotBoth()
        {
            var both = new RecurrenceSettings { RecurrenceType = RecurrenceType.Monthly, StartDate = D(2024, 1, 1), Interval = 1, DayOfMonth = 1, Occurrences = 2, EndDate = D(2024, 6, 1) };
            var neither = new RecurrenceSettings { RecurrenceType = RecurrenceType.Monthly, StartDate = D(2024, 1, 1), Interval = 1, DayOfMonth = 1 };
            // The lambda does not enumerate the result, so these rules must be refused when
            // CalculateOccurrences is called, not later.
            Assert.Throws<ArgumentException>(() => new Calculator().CalculateOccurrences(both));
            Assert.Throws<ArgumentException>(() => new Calculator().CalculateOccurrences(neither));
        }

        [Fact]
        public void RulesWhoseDateNeverAdvancesAreRefused()
        {
            var mondays = new RecurrenceSettings { RecurrenceType = RecurrenceType.Daily, StartDate = D(2024, 1, 1), Interval = 0, Monday = true, EndDate = D(2024, 2, 1) };
            var nthYearly = new RecurrenceSettings { RecurrenceType = RecurrenceType.YearNth, StartDate = D(2024, 1, 1), Interval = 0, Instance = 2, MonthOfYear = 3, Tuesday = true, EndDate = D(2026, 12, 31) };
            // Interval 0 never moves the date. Both a daily rule and a YearNth rule must be
            // refused at the call, even though each has an EndDate.
            Assert.Throws<ArgumentException>(() => new Calculator().CalculateOccurrences(mondays));
            Assert.Throws<ArgumentException>(() => new Calculator().CalculateOccurrences(nthYearly));
        }
    }
}
