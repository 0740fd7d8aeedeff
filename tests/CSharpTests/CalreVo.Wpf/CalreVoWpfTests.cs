/*
 * Tests the date helpers of CalendarTools, the editing of a vswCalendarEvent, and three small
 * helpers: compression, number reading and the Messenger. The calendar checks cover how week and
 * month bounds are found, how impossible dates are clamped or rejected, how a short bit mask of
 * weekdays is read, and when an entry counts as all-day. The event tests drive SetDateTimeUTC,
 * ResizeAtDay, MoveAtDay and the move-operation pair, counting the Dirty and Updated events these
 * raise.
 */
using System;
using System.Text;
using CalreVo.Wpf;
using Xunit;

namespace ReflexClient.Tests
{
    public class CalendarToolsTests
    {
        [Fact]
        public void WeekStartsOnTheChosenDayAtOrBeforeTheDate()
        {
            // 16 May 2024 is a Thursday. The week start is the nearest chosen weekday at or before
            // it: three days back for Monday, five for Saturday, none for Thursday, and the time
            // of day is kept.
            var thursday = new DateTime(2024, 5, 16, 10, 30, 0);
            Assert.Equal(new DateTime(2024, 5, 13, 10, 30, 0), CalendarTools.GetFirstDayOfWeek(thursday, DayOfWeek.Monday));
            Assert.Equal(new DateTime(2024, 5, 11, 10, 30, 0), CalendarTools.GetFirstDayOfWeek(thursday, DayOfWeek.Saturday));
            Assert.Equal(thursday, CalendarTools.GetFirstDayOfWeek(thursday, DayOfWeek.Thursday));
        }

        [Fact]
        public void MonthBoundsFollowTheMonthLength()
        {
            // February 2024 has 29 days.
            Assert.Equal(new DateTime(2024, 2, 29), CalendarTools.GetLastDayOfMonth(new DateTime(2024, 2, 10)));
            Assert.Equal(new DateTime(2023, 2, 1), CalendarTools.GetFirstDayOfMonth(new DateTime(2023, 2, 17)));
        }

        [Fact]
        public void ValidDateClampsTheDayAndRejectsWhatIsOutOfRange()
        {
            // A day past the month's end becomes the last day (30 February 2023 gives the 28th, 31
            // April gives the 30th). Month 13 and year 9999 give DateMinValue instead of an
            // exception.
            Assert.Equal(new DateTime(2023, 2, 28), CalendarTools.GetValidDate(2023, 2, 30));
            Assert.Equal(new DateTime(2024, 4, 30), CalendarTools.GetValidDate(2024, 4, 31));
            Assert.Equal(CalendarTools.DateMinValue, CalendarTools.GetValidDate(2024, 13, 1));
            Assert.Equal(CalendarTools.DateMinValue, CalendarTools.GetValidDate(9999, 1, 1));
        }

        [Fact]
        public void DayMasksSelectAndWalkTheDays()
        {
            // Each weekday has its own bit, so OR-ing Monday and Wednesday gives a mask that holds
            // both. The result of the OR is cast back to short for the mask parameters.
            short mondayWednesday = (short)(CalendarTools.DayOfWeek_MaskValue(DayOfWeek.Monday) | CalendarTools.DayOfWeek_MaskValue(DayOfWeek.Wednesday));
            Assert.Equal(new[] { DayOfWeek.Monday, DayOfWeek.Wednesday }, CalendarTools.DayOfWeek_FromMask(mondayWednesday).ToArray());
            Assert.True(CalendarTools.DayOfWeek_IsSelected(new DateTime(2024, 5, 15), mondayWednesday));
            Assert.False(CalendarTools.DayOfWeek_IsSelected(new DateTime(2024, 5, 16), mondayWednesday));
            // The search wraps around the week: after Friday the next selected day is Monday.
            Assert.Equal(DayOfWeek.Wednesday, CalendarTools.DayOfWeek_NextDayFromMask(DayOfWeek.Monday, mondayWednesday));
            Assert.Equal(DayOfWeek.Monday, CalendarTools.DayOfWeek_NextDayFromMask(DayOfWeek.Friday, mondayWednesday));
            Assert.Equal(DayOfWeek.Monday, CalendarTools.DayOfWeek_FirstDayFromMask(mondayWednesday));
            // Days are counted forward from Saturday to Monday, which is 2.
            Assert.Equal(2, CalendarTools.DayOfWeek_Difference(DayOfWeek.Saturday, DayOfWeek.Monday));
            // From Wednesday 15 May the next Monday is five days on, the 20th.
            Assert.Equal(new DateTime(2024, 5, 20), CalendarTools.Next(new DateTime(2024, 5, 15), DayOfWeek.Monday));
        }

        [Fact]
        public void AllDayMeansMidnightAndWholeDays()
        {
            // Durations are in minutes. 2880 is two whole days from midnight, so the entry is
            // all-day. 1500 is not a multiple of 1440, and an 8:00 start fails even with a whole
            // day.
            Assert.True(CalendarTools.GetAllDay(new DateTime(2024, 5, 15), 2880));
            Assert.False(CalendarTools.GetAllDay(new DateTime(2024, 5, 15), 1500));
            Assert.False(CalendarTools.GetAllDay(new DateTime(2024, 5, 15, 8, 0, 0), 1440));
            // Seconds and milliseconds are dropped without rounding: 13:23:45.678 gives 13:23, not
            // 13:24.
            Assert.Equal(new DateTime(2024, 5, 15, 13, 23, 0), CalendarTools.DateTimeInMinutes(new DateTime(2024, 5, 15, 13, 23, 45, 678)));
        }
    }

    public class CalendarEventTests
    {
        [Fact]
        public void AllDayEntryEndsAtMidnightAfterItsLastDay()
        {
            var evt = new vswCalendarEvent(7);
            // A start and an end on the same UTC midnight with the all-day flag make a one-day
            // entry. EndDate is the next midnight, and Display_EndDate is 23:59 of the last day.
            evt.SetDateTimeUTC(new DateTime(2024, 5, 15, 0, 0, 0, DateTimeKind.Utc), new DateTime(2024, 5, 15, 0, 0, 0, DateTimeKind.Utc), true);

            Assert.True(evt.isAllDay);
            Assert.Equal(new DateTime(2024, 5, 15), evt.StartDate);
            Assert.Equal(new DateTime(2024, 5, 16), evt.EndDate);
            Assert.Equal(new DateTime(2024, 5, 15, 23, 59, 0), evt.Display_EndDate);
        }

        [Fact]
        public void ResizingMovesOnlyTheDraggedEdgeAndMovingKeepsTheLength()
        {
            var evt = new vswCalendarEvent(1);
            evt.SetDateTimeUTC(new DateTime(2024, 5, 13, 0, 0, 0, DateTimeKind.Utc), new DateTime(2024, 5, 15, 0, 0, 0, DateTimeKind.Utc), true);
            int dirty = 0;
            evt.Dirty += (s, e) => dirty++;

            // The entry covers 13 to 15 May. The day given to a right-edge resize is taken as the
            // new last day, so the 17th gives an EndDate of midnight on the 18th.
            evt.ResizeAtDay(new DateTime(2024, 5, 17), eCalendarSide.Right);
            Assert.Equal(new DateTime(2024, 5, 13), evt.StartDate);
            Assert.Equal(new DateTime(2024, 5, 18), evt.EndDate);

            // Moving the left edge to the 14th leaves EndDate as it was.
            evt.ResizeAtDay(new DateTime(2024, 5, 14), eCalendarSide.Left);
            Assert.Equal(new DateTime(2024, 5, 14), evt.StartDate);
            Assert.Equal(new DateTime(2024, 5, 18), evt.EndDate);

            // Past the other edge: refused.
            evt.ResizeAtDay(new DateTime(2024, 5, 20), eCalendarSide.Left);
            Assert.Equal(new DateTime(2024, 5, 14), evt.StartDate);

            // Moving keeps the span: the entry covered 14 to 17 May, so starting on 3 June it ends
            // at midnight on the 7th.
            evt.MoveAtDay(new DateTime(2024, 6, 3));
            Assert.Equal(new DateTime(2024, 6, 3), evt.StartDate);
            Assert.Equal(new DateTime(2024, 6, 7), evt.EndDate);
            // Two resizes and one move raise Dirty, and the refused resize raises none.
            Assert.Equal(3, dirty);
        }

        [Fact]
        public void MoveIsReportedOnlyWhenTheDatesChanged()
        {
            var evt = new vswCalendarEvent(3);
            evt.SetDateTimeUTC(new DateTime(2024, 5, 13, 9, 0, 0, DateTimeKind.Utc), new DateTime(2024, 5, 13, 10, 0, 0, DateTimeKind.Utc), false);
            int updated = 0;
            // The handler also checks that the event argument carries this same entry.
            evt.Updated += (s, e) => { updated++; Assert.Same(evt, e.Event); };

            evt.Start_Move_Operation();
            // A move operation that changes nothing completes without raising Updated.
            evt.Complete_Move_Operation();
            Assert.Equal(0, updated);

            evt.Start_Move_Operation();
            evt.MoveAtDay(evt.StartDate.AddDays(1));
            evt.Complete_Move_Operation();
            Assert.Equal(1, updated);
            // The one-hour timed entry moved by a day keeps its length.
            Assert.Equal(TimeSpan.FromHours(1), evt.Duration);
        }
    }

    public class WpfHelpersTests
    {
        [Fact]
        public void ZipRoundTripGivesTheBytesBack()
        {
            byte[] data = Encoding.UTF8.GetBytes(new string('x', 5000) + "fin");
            // 5000 identical characters compress well, so the zipped form must be shorter, and the
            // trailing text checks that the end of the data comes back too.
            byte[] zipped = ZipHelper.Zip(data);

            Assert.True(zipped.Length < data.Length);
            Assert.Equal(data, ZipHelper.Unzip_ToByteArray(zipped));
        }

        [Fact]
        public void ValReadsTheLeadingNumber()
        {
            // Val reads the number at the start of a string and ignores what follows. Null gives
            // 0, the character '7' gives 7, and boolean true gives -1.
            Assert.Equal(12.5, NumericHelper.Val("12.5 kg"));
            Assert.Equal(0, NumericHelper.Val((string)null));
            Assert.Equal(7, NumericHelper.Val('7'));
            Assert.Equal(-1, NumericHelper.Val((object)true));
            // The comma in 1,234.5 is accepted.
            Assert.True(NumericHelper.IsNumeric("1,234.5"));
            Assert.False(NumericHelper.IsNumeric("abc"));
        }

        [Fact]
        public void MessagesReachTheRecipientsOfTheirTypeAndContext()
        {
            var messenger = new Messenger();
            var recipient = new object();
            string received = null;
            messenger.Register<string>(recipient, m => received = m, 1);

            // The recipient is registered for strings in context 1. A string in context 2, or one
            // sent as object, does not reach it, so delivery matches both the message type and the
            // context.
            messenger.Send("other context", 2);
            messenger.Send((object)"other type", 1);
            Assert.Null(received);

            messenger.Send("hello", 1);
            Assert.Equal("hello", received);

            messenger.Unregister<string>(recipient);
            // After Unregister the recipient keeps the last value it received.
            messenger.Send("after", 1);
            Assert.Equal("hello", received);
        }
    }
}
