/*
 * Read-only recurrence rule whose fields are read according to RecurrenceType; EndDate is
 * nullable, so a rule may have no end date.
 */
using System;
namespace RecurrenceCalculator
{
	public interface IRecurrence
	{
		int DayOfMonth { get; }

		bool Sunday { get; }

		bool Monday { get; }

		bool Tuesday { get; }

		bool Wednesday { get; }

		bool Thursday { get; }

		bool Friday { get; }

		bool Saturday { get; }

		int Instance { get; }

		int Interval { get; }

		int MonthOfYear { get; }

		int Occurrences { get; }

		DateTime StartDate { get; }

		RecurrenceType RecurrenceType { get; }

		DateTime? EndDate { get; }
	}
}
